''' <summary>
''' Holds shared integer constants for attack, defense and level values, plus enums of card colors
''' and comparison operators.
''' </summary>
Public Class Constants
	Public Const AnyAtkDef As Integer = 9999
	Public Const AnyLevel As Integer = 9999
	Public Const UnknownAtkDef As Integer = -1

	Public Enum CardColor
		Yellow
		Orange
		Purple
		Blue
		Green
		Pink
	End Enum 'CardColor

	Public Enum [Operator]
		Equals
		LessThan
		GreaterThan
		LessThanOrEquals
		GreaterThanOrEquals
	End Enum 'Operator

End Class 'Constants
