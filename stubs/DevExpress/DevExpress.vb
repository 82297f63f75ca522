' Stand-in for the DevExpress controls that SysaRex uses (no registry serves DevExpress):
' each class stands on the WinForms control it resembles, with only the members SysaRex calls.
' Skins are drawing only, so registering and enabling them does nothing here.
Namespace DevExpress.XtraEditors
    ''' <summary>
    ''' Skin registration and enabling are empty here. DevExpress's BonusSkins.Register and
    ''' SkinManager.EnableFormSkins do register the bonus skins and skin form title bars.
    ''' </summary>
    Public Class XtraForm
        Inherits Form
    End Class

    Public Class GroupControl
        Inherits GroupBox
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class MemoEdit
        Inherits TextBox
        Public ReadOnly Property Properties As MemoEditProperties

        Public Sub New()
            Multiline = True
            ScrollBars = ScrollBars.Vertical
            Properties = New MemoEditProperties(Me)
        End Sub
    End Class

    Public Class MemoEditProperties
        Implements ISupportInitialize
        Private ReadOnly Owner As MemoEdit

        Public Sub New(owner As MemoEdit)
            Me.Owner = owner
        End Sub

        Public Property [ReadOnly] As Boolean
            Get
                Return Owner.ReadOnly
            End Get
            Set(value As Boolean)
                Owner.ReadOnly = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LabelControl
        Inherits Label
        Public Sub New()
            AutoSize = True
        End Sub
    End Class

    Public Class SimpleButton
        Inherits Button
    End Class

    Public Class XtraMessageBox
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function
    End Class
End Namespace

Namespace DevExpress.UserSkins
    Public Class BonusSkins
        Public Shared Sub Register()
        End Sub
    End Class
End Namespace

Namespace DevExpress.Skins
    Public Class SkinManager
        Public Shared Sub EnableFormSkins()
        End Sub
    End Class
End Namespace
