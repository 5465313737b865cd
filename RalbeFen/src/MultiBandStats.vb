''' <summary>
''' Holds the minimum, maximum, mean and standard deviation for each of the red, green and blue
''' bands; the extremes are Long and the mean and spread are Double.
''' </summary>
<Serializable()> Public Class MultiBandStats
    Public RedMin As Long
    Public RedMax As Long
    Public RedMean As Double
    Public RedStdDev As Double
    Public GreenMin As Long
    Public GreenMax As Long
    Public GreenMean As Double
    Public GreenStdDev As Double
    Public BlueMin As Long
    Public BlueMax As Long
    Public BlueMean As Double
    Public BlueStdDev As Double

End Class
