' Stores two part-program distances, prehit and retract, as read-write properties that each start
' at 8.
Namespace WriteFeaturesToPP

	Public Class PartProgammSettings
		''' <summary>
		''' Protected, so subclasses can also change these directly without the properties.
		''' </summary>
		Protected _Prehit As Double = 8
		Protected _Retract As Double = 8

		Public Property Prehit As Double
			Get
				Return _Prehit
			End Get
			Set(ByVal value As Double)
				_Prehit = value
			End Set
		End Property

		Public Property Retract As Double
			Get
				Return _Retract
			End Get
			Set(ByVal value As Double)
				_Retract = value
			End Set
		End Property


	End Class
End Namespace
