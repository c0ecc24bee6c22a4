' Stand-in for FixedLengthString of Visual Basic's VB6 compatibility library, which is not to be
' had here: a string that always holds the number of characters it was made with.
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6
    Public Class FixedLengthString
        Private ReadOnly text As String

        Public Sub New(ByVal MaxChars As Integer)
            text = New String(" "c, MaxChars)
        End Sub

        Public Overrides Function ToString() As String
            Return text
        End Function
    End Class
End Namespace
