' Replacement of the used surface of Telerik's RadLabel and RadToggleSwitch, written from the AFIP
' forms that call them and built on Windows Forms' Label and CheckBox. Not Telerik's code.
Imports System.ComponentModel

Namespace Telerik.WinControls.UI

    ''' <summary>A Label whose alignment is set through TextAlignment.</summary>
    Public Class RadLabel
        Inherits Label
        Implements ISupportInitialize

        Public Property TextAlignment As ContentAlignment
            Get
                Return TextAlign
            End Get
            Set(value As ContentAlignment)
                TextAlign = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>An on/off switch (a CheckBox) whose state is Value.</summary>
    Public Class RadToggleSwitch
        Inherits CheckBox
        Implements ISupportInitialize

        Public Property Value As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
