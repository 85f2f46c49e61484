' Enum of parameter kinds: value, text, combo box, date text.
Option Strict On
Option Explicit On

Namespace LibTypesPublic
#Region "eparameterType"

	Public Enum eParameterType
		Value = 0
		Text
		ComboBox
		TextDate
	End Enum
#End Region
End Namespace
