Namespace GeoStatisticalTool
''' <summary>
''' Semivariogram model types, in the order of TheoreticalModelControl's uxModels list.
''' </summary>
Public Enum Model
    Circular
    Exponential
    Gaussian
    Spherical
    Linear
End Enum

''' <summary>
''' A theoretical semivariogram: Range, partial sill C1 and nugget C0, and the semivariance at a
''' distance.
''' </summary>
Public Interface IKrigingModel
    Property Range() As Double
    Property C1() As Double
    Property C0() As Double
    ReadOnly Property Name() As String
    ReadOnly Property ModelType() As Model
    Function GetValue(ByVal distance As Double) As Double
End Interface
End Namespace
