''' <summary>
''' The control types the dialogs are designed with, in their plainest form: the standard Button,
''' Label and RadioButton.
''' </summary>
Public Class ButtonEx
    Inherits Button
End Class

Public Class LabelEx
    Inherits Label
End Class

Public Class RadioButtonEx
    Inherits RadioButton
End Class
