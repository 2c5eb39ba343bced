Namespace Controles
    ''' <summary>
    ''' A MaskedTextBox built with its mask (digit masks such as "00-00000000-0").
    ''' </summary>
    Public Class MaskedNumericTextBox
        Inherits MaskedTextBox

        Public Sub New(mask As String)
            MyBase.New(mask)
        End Sub
    End Class
End Namespace
