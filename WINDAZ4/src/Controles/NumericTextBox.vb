Namespace Controles
    ''' <summary>
    ''' A TextBox that takes only digits as typed, plus one decimal comma when built withComma.
    ''' Text set from code is kept as given.
    ''' </summary>
    Public Class NumericTextBox
        Inherits TextBox

        Private ReadOnly conComa As Boolean

        Public Sub New()
            Me.New(False)
        End Sub

        Public Sub New(withComma As Boolean)
            conComa = withComma
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If Not (Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) OrElse (conComa AndAlso e.KeyChar = ","c AndAlso Not Text.Contains(","))) Then
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub

        ''' <summary>
        ''' The whole number in Text, 0 when empty or not a number.
        ''' </summary>
        Public ReadOnly Property IntValue As Integer
            Get
                Dim valor As Integer
                Return If(Integer.TryParse(Text, valor), valor, 0)
            End Get
        End Property

        ''' <summary>
        ''' The number in Text (current culture), 0 when empty or not a number.
        ''' </summary>
        Public ReadOnly Property DecimalValue As Decimal
            Get
                Dim valor As Decimal
                Return If(Decimal.TryParse(Text, valor), valor, 0D)
            End Get
        End Property
    End Class
End Namespace
