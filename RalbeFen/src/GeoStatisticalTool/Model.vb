' Five interchangeable semivariogram models for kriging, each implementing IKrigingModel with the
' same three settable parameters: Range, C1 (sill) and C0 (nugget). A caller sets the parameters
' and then calls GetValue with a separation distance to get the semivariance. Name gives a display
' label and ModelType the matching Model enum value, so code can choose a model through the
' interface without knowing its class. Each instance keeps its own fields, and nothing is shared
' between classes or instances.
Namespace GeoStatisticalTool
	Public Class ModelSpherical
		Implements RalbeFen.GeoStatisticalTool.IKrigingModel
		Public Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' Defaults are range 1, sill 0 and nugget 0, so until C1 is set GetValue returns the
		''' nugget at every distance.
		''' </summary>
		Private mrange As Double = 1
		Private msill As Double = 0
		Private mnugget As Double = 0

#Region "IKrigingModel Members"

		Public Property Range() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.Range
			Get
				Return Me.mrange
			End Get
			Set(ByVal value As Double)
				Me.mrange = value
			End Set
		End Property

		Public Property C1() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.C1
			Get
				Return Me.msill
			End Get
			Set(ByVal value As Double)
				Me.msill = value
			End Set
		End Property

		Public Property C0() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.C0
			Get
				Return Me.mnugget
			End Get
			Set(ByVal value As Double)
				Me.mnugget = value
			End Set
		End Property

		Public ReadOnly Property Name() As String Implements RalbeFen.GeoStatisticalTool.IKrigingModel.Name
			Get
				Return "Spherical"
			End Get
		End Property

		Public ReadOnly Property ModelType() As Model Implements RalbeFen.GeoStatisticalTool.IKrigingModel.ModelType
			Get
				Return Model.Spherical
			End Get
		End Property

		''' <summary>
		''' Spherical semivariance: rises as 1.5(h/a) - 0.5(h/a)^3 and is flat at nugget + sill from the range on.
		''' </summary>
		Public Function GetValue(ByVal distance As Double) As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.GetValue
			' Taking the absolute value lets callers pass signed offsets, so every branch below
			' sees a non-negative h.
			Dim h As Double = System.Math.Abs(distance)
			' Zero distance yields only the nugget; any positive h adds the sill term on top of
			' it.
			If h = 0 Then
				Return Me.mnugget
			ElseIf h < Me.mrange Then
				' Worked example: Range 10, C1 2, C0 0.5 and h 5 give r 0.5, so 1.5*0.5 -
				' 0.5*0.125 = 0.6875, times 2 is 1.375, plus 0.5 is 1.875.
				Dim r As Double = h / Me.mrange
				Return Me.mnugget + Me.msill * (1.5 * r - 0.5 * r * r * r)
			Else
				' At r = 1 the polynomial is 1.5 - 0.5 = 1, so this plateau joins the curved
				' branch without a jump. With Range 0 the test h < 0 never holds, and every
				' nonzero distance lands here.
				Return Me.mnugget + Me.msill
			End If
		End Function

#End Region
	End Class

	Public Class ModelExponential
		Implements RalbeFen.GeoStatisticalTool.IKrigingModel
		Public Sub New()
			MyBase.New()
		End Sub

		Private mrange As Double = 1
		Private msill As Double = 0
		Private mnugget As Double = 0

#Region "IKrigingModel Members"

		Public Property Range() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.Range
			Get
				Return Me.mrange
			End Get
			Set(ByVal value As Double)
				Me.mrange = value
			End Set
		End Property

		Public Property C1() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.C1
			Get
				Return Me.msill
			End Get
			Set(ByVal value As Double)
				Me.msill = value
			End Set
		End Property

		Public Property C0() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.C0
			Get
				Return Me.mnugget
			End Get
			Set(ByVal value As Double)
				Me.mnugget = value
			End Set
		End Property

		Public ReadOnly Property Name() As String Implements RalbeFen.GeoStatisticalTool.IKrigingModel.Name
			Get
				Return "Exponential"
			End Get
		End Property

		Public ReadOnly Property ModelType() As Model Implements RalbeFen.GeoStatisticalTool.IKrigingModel.ModelType
			Get
				Return Model.Exponential
			End Get
		End Property

		Public Function GetValue(ByVal distance As Double) As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.GetValue
            If distance = 0 Then
                Return Me.mnugget
            Else
                ' The curve only approaches the sill: with the factor 3, at distance = Range the
                ' bracket is 1 - e^-3, about 0.95. For example, Range 10, C1 2, C0 0.5 and
                ' distance 10 give 0.5 + 2*0.950 = 2.40. With Range 0 the exponent becomes
                ' negative infinity, Exp returns 0, and the result is nugget + sill.
                Return Me.mnugget + Me.msill * (1 - System.Math.Exp(-3 * System.Math.Abs(distance) / Me.mrange))
            End If
		End Function

#End Region
	End Class

	Public Class ModelGaussian
		Implements RalbeFen.GeoStatisticalTool.IKrigingModel
		Public Sub New()
			MyBase.New()
		End Sub

		Private mrange As Double = 1
		Private msill As Double = 0
		Private mnugget As Double = 0

#Region "IKrigingModel Members"

		Public Property Range() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.Range
			Get
				Return Me.mrange
			End Get
			Set(ByVal value As Double)
				Me.mrange = value
			End Set
		End Property

		Public Property C1() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.C1
			Get
				Return Me.msill
			End Get
			Set(ByVal value As Double)
				Me.msill = value
			End Set
		End Property

		Public Property C0() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.C0
			Get
				Return Me.mnugget
			End Get
			Set(ByVal value As Double)
				Me.mnugget = value
			End Set
		End Property

		Public ReadOnly Property Name() As String Implements RalbeFen.GeoStatisticalTool.IKrigingModel.Name
			Get
				Return "Gaussian"
			End Get
		End Property

		Public ReadOnly Property ModelType() As Model Implements RalbeFen.GeoStatisticalTool.IKrigingModel.ModelType
			Get
				Return Model.Gaussian
			End Get
		End Property

		''' <summary>
		''' Gaussian semivariance; the factor 3 makes the curve reach about 95% of the sill at distance = Range.
		''' </summary>
		Public Function GetValue(ByVal distance As Double) As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.GetValue
			If distance = 0 Then
				Return Me.mnugget
			Else
				' Squaring the distance makes its sign irrelevant, so no Abs is needed here.
				' Worked example: Range 10, C1 2, C0 0.5 and distance 5 give an exponent of
				' -3*25/100 = -0.75 and Exp of about 0.472, so the result is 0.5 + 2*0.528 = 1.56.
				Return Me.mnugget + Me.msill * (1 - System.Math.Exp(-3 * distance * distance / (Me.mrange * Me.mrange)))
			End If
		End Function

#End Region
	End Class

	Public Class ModelCircular
		Implements RalbeFen.GeoStatisticalTool.IKrigingModel
		Public Sub New()
			MyBase.New()
		End Sub

		Private mrange As Double = 1
		Private msill As Double = 0
		Private mnugget As Double = 0

#Region "IKrigingModel Members"

		Public Property Range() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.Range
			Get
				Return Me.mrange
			End Get
			Set(ByVal value As Double)
				Me.mrange = value
			End Set
		End Property

		Public Property C1() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.C1
			Get
				Return Me.msill
			End Get
			Set(ByVal value As Double)
				Me.msill = value
			End Set
		End Property

		Public Property C0() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.C0
			Get
				Return Me.mnugget
			End Get
			Set(ByVal value As Double)
				Me.mnugget = value
			End Set
		End Property

		Public ReadOnly Property Name() As String Implements RalbeFen.GeoStatisticalTool.IKrigingModel.Name
			Get
				Return "Circular"
			End Get
		End Property

		Public ReadOnly Property ModelType() As Model Implements RalbeFen.GeoStatisticalTool.IKrigingModel.ModelType
			Get
				Return Model.Circular
			End Get
		End Property

		''' <summary>
		''' Circular semivariance: the overlap of two discs of diameter Range, flat at nugget + sill from the range on.
		''' </summary>
		Public Function GetValue(ByVal distance As Double) As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.GetValue
			Dim h As Double = System.Math.Abs(distance)
			If h = 0 Then
				Return Me.mnugget
			ElseIf h < Me.mrange Then
				Dim r As Double = h / Me.mrange
				' Worked example: Range 10, C1 2, C0 0.5 and h 5 give r 0.5. Acos(0.5) is pi/3, so
				' the second term is 0.667 and the third is 0.318*0.866 = 0.276. The bracket is
				' then 1 - 0.667 + 0.276 = 0.609, and times 2 plus 0.5 gives 1.72. At r = 1 both
				' Acos and Sqrt are 0, so the bracket reaches 1 and meets the plateau.
				Return Me.mnugget + Me.msill * (1 - 2 / System.Math.PI * System.Math.Acos(r) + 2 * r / System.Math.PI * System.Math.Sqrt(1 - r * r))
			Else
				Return Me.mnugget + Me.msill
			End If
		End Function

#End Region
	End Class

	Public Class ModelLineal
		Implements RalbeFen.GeoStatisticalTool.IKrigingModel
		Public Sub New()
			MyBase.New()
		End Sub

		Private mrange As Double = 1
		Private msill As Double = 0
		Private mnugget As Double = 0

#Region "IKrigingModel Members"

		Public Property Range() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.Range
			Get
				Return Me.mrange
			End Get
			Set(ByVal value As Double)
				Me.mrange = value
			End Set
		End Property

		Public Property C1() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.C1
			Get
				Return Me.msill
			End Get
			Set(ByVal value As Double)
				Me.msill = value
			End Set
		End Property

		Public Property C0() As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.C0
			Get
				Return Me.mnugget
			End Get
			Set(ByVal value As Double)
				Me.mnugget = value
			End Set
		End Property

        Public ReadOnly Property Name() As String Implements RalbeFen.GeoStatisticalTool.IKrigingModel.Name
            Get
                Return "Lineal"
            End Get
        End Property

        Public ReadOnly Property ModelType() As Model Implements RalbeFen.GeoStatisticalTool.IKrigingModel.ModelType
            Get
                ' The Name string is "Lineal" while the enum value is Model.Linear, so matching by
                ' name and matching by type use different spellings.
                Return Model.Linear
            End Get
        End Property

        Public Function GetValue(ByVal distance As Double) As Double Implements RalbeFen.GeoStatisticalTool.IKrigingModel.GetValue
            ' No separate zero branch is needed, because at distance 0 the slope term vanishes and
            ' the nugget is returned. Worked example: Range 10, C1 2, C0 0.5 and distance 5 give
            ' 0.5 + 2/10*5 = 1.5. From distance 10 on, the result stays at 2.5.
            If distance < Me.mrange Then
                Return Me.mnugget + Me.msill / Me.mrange * System.Math.Abs(distance)
            Else
                Return Me.mnugget + Me.msill
            End If
        End Function

#End Region
    End Class

End Namespace
