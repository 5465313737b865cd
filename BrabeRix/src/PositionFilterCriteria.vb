' Decides whether a GPS position passes a configurable list of quality thresholds. FilterPosition
' first marks the position as passing, then checks it against every criterion in the list. Each
' failing check clears the pass flag and writes a reason text, so when several checks fail, the
' reason left behind is the one from the last failing criterion in list order. An empty list, or a
' criterion whose FilterType matches no case, leaves the position passing.
Imports System.Collections.Generic
Imports RalbeFen

Public Class PositionFilters : Inherits List(Of PositionFilterCriteria)
    ''' <summary>
    ''' Pos is ByRef, so the caller's variable receives the flag and the reason even if
    ''' PositionObject is a value type.
    ''' </summary>
    Public Sub FilterPosition(ByRef Pos As MapDisplayControl.PositionObject)

        Pos.PositionMeetsQualityCriteria = True
        For Each Criterion As PositionFilterCriteria In Me
            Select Case Criterion.FilterType
                Case PositionFilterCriteria.PosFilterEnum.GPSQuality
                    ' GPS status is a floor: with a criterion of 4, a status of 3 fails and a
                    ' status of 4 passes.
                    If Pos.GPSStatusInt < Criterion.FilterCriteria Then
                        Pos.PositionMeetsQualityCriteria = False
                        Pos.BadGPSCriteria = "GPS Status Below Min Criteria"
                    End If
                Case PositionFilterCriteria.PosFilterEnum.HDOP
                    ' HDOP and the measures below it are ceilings, and reaching the limit already
                    ' fails: with a criterion of 2, an HDOP of 2.0 is rejected.
                    If Pos.HDOP >= Criterion.FilterCriteria Then
                        Pos.PositionMeetsQualityCriteria = False
                        Pos.BadGPSCriteria = "Poor Satellite Geometry-HDOP"
                    End If
                Case PositionFilterCriteria.PosFilterEnum.DifferentialAge
                    If Pos.DiffAge >= Criterion.FilterCriteria Then
                        Pos.PositionMeetsQualityCriteria = False
                        Pos.BadGPSCriteria = "Old Correction Data"
                    End If
                Case PositionFilterCriteria.PosFilterEnum.PDOP
                    If Pos.PDOP >= Criterion.FilterCriteria Then
                        Pos.PositionMeetsQualityCriteria = False
                        Pos.BadGPSCriteria = "Poor Satellite Geometry-PDOP"
                    End If
                Case PositionFilterCriteria.PosFilterEnum.VDOP
                    If Pos.VDOP >= Criterion.FilterCriteria Then
                        Pos.PositionMeetsQualityCriteria = False
                        Pos.BadGPSCriteria = "Poor Satellite Geometry-VDOP"
                    End If
                Case PositionFilterCriteria.PosFilterEnum.HorizAcc
                    If Pos.HorizErrorEst >= Criterion.FilterCriteria Then
                        Pos.PositionMeetsQualityCriteria = False
                        ' The reason carries the estimate rounded to three places, so 0.12345
                        ' gives "Poor Horizontal Accuracy-0.123".
                        Pos.BadGPSCriteria = "Poor Horizontal Accuracy-" & Math.Round(Pos.HorizErrorEst, 3)
                    End If
                Case PositionFilterCriteria.PosFilterEnum.VertAcc
                    If Pos.VerticalErrorEst >= Criterion.FilterCriteria Then
                        Pos.PositionMeetsQualityCriteria = False
                        Pos.BadGPSCriteria = "Poor Vertical Accuracy-" & Math.Round(Pos.VerticalErrorEst, 3)
                    End If
            End Select
        Next
    End Sub
End Class


Public Class PositionFilterCriteria
    Public Enum PosFilterEnum
        GPSQuality = 1
        HDOP = 2
        DifferentialAge = 3
        VDOP = 4
        PDOP = 5
        HorizAcc = 6
        VertAcc = 7
    End Enum
    Public FilterType As PosFilterEnum
    ''' <summary>
    ''' The threshold's meaning depends on FilterType: it is a minimum for GPSQuality and a maximum
    ''' for every other type.
    ''' </summary>
    Public FilterCriteria As Single

End Class
