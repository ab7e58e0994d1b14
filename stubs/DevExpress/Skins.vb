' Stand-in for DevExpress skinning, which is a renderer and is not rebuilt: skins are registered and
' named, and the form keeps the look of Windows Forms.

Namespace DevExpress.UserSkins
    Public NotInheritable Class BonusSkins
        Public Shared Sub Register()
        End Sub
    End Class
End Namespace

Namespace DevExpress.Skins
    Public NotInheritable Class SkinManager
        Public Shared Sub EnableFormSkins()
        End Sub
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    Public Class UserLookAndFeel
        Public Property SkinName As String
        Public Property UseDefaultLookAndFeel As Boolean = True
    End Class
End Namespace
