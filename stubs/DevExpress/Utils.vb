' Stand-in for DevExpress super tooltips, shown in a Windows Forms tooltip, and for the appearance
' settings that the designer gives a control.

Imports System.Drawing
Imports System.Windows.Forms

Namespace DevExpress.Utils
    Public Class ToolTipItem
        Public Property Text As String
        Public Property LeftIndent As Integer
    End Class

    Public Class ToolTipTitleItem
        Inherits ToolTipItem
    End Class

    Public Class SuperToolTip
        Public ReadOnly Property Items As New List(Of ToolTipItem)

        Friend Sub ShowOn(control As Control)
            Dim tip As New ToolTip()
            Dim lines As New List(Of String)
            For Each item As ToolTipItem In Items
                If TypeOf item Is ToolTipTitleItem Then
                    tip.ToolTipTitle = item.Text
                Else
                    lines.Add(item.Text)
                End If
            Next
            tip.SetToolTip(control, String.Join(Environment.NewLine, lines))
        End Sub
    End Class

    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
    End Class

    Public Class AppearanceObject
        Public Property BackColor As Color
        Public ReadOnly Property Options As New AppearanceOptions
    End Class
End Namespace
