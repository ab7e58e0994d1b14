' Stand-in for the DevExpress editor parts that SetPDFPrinter's designer names.

Namespace DevExpress.XtraEditors.Controls
    Public Enum ButtonPredefines
        Combo
    End Enum

    Public Enum TextEditStyles
        Standard
        DisableTextEditor
    End Enum

    Public Enum BorderStyles
        NoBorder
    End Enum

    Public Class EditorButton
        Public Sub New(kind As ButtonPredefines)
        End Sub
    End Class

    Public Class RadioGroupItem
        Public ReadOnly Property Value As Object
        Public ReadOnly Property Description As String

        Public Sub New(value As Object, description As String)
            Me.Value = value
            Me.Description = description
        End Sub
    End Class

    Public Class CheckedListBoxItem
        Public ReadOnly Property Value As Object

        Public Sub New(value As Object)
            Me.Value = value
        End Sub
    End Class

    Public Delegate Sub ItemCheckEventHandler(sender As Object, e As ItemCheckEventArgs)

    ''' <summary>Raised after the item's state has changed.</summary>
    Public Class ItemCheckEventArgs
        Inherits EventArgs
        Public ReadOnly Property Index As Integer
        Public ReadOnly Property State As System.Windows.Forms.CheckState

        Public Sub New(index As Integer, state As System.Windows.Forms.CheckState)
            Me.Index = index
            Me.State = state
        End Sub
    End Class
End Namespace
