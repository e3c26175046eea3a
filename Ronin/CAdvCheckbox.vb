''' <summary>
''' A CheckBox subclass that adds no members, inheriting all behavior unchanged.
''' </summary>
Public Class CAdvCheckBox
    Inherits CheckBox

End Class
