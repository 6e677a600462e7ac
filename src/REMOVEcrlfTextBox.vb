''' <summary>
''' A TextBox subclass that adds nothing and acts exactly like TextBox.
''' </summary>
Public Class REMOVEcrlfTextBox
    Inherits TextBox
End Class
