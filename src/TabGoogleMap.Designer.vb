Partial Class TabGoogleMap
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabGoogleMap))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.panPreviewBack = New System.Windows.Forms.Panel()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.TextBoxAddress = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.panPreviewBack.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'panPreviewBack
        '
        Me.panPreviewBack.AccessibleDescription = Nothing
        Me.panPreviewBack.AccessibleName = Nothing
        resources.ApplyResources(Me.panPreviewBack, "panPreviewBack")
        Me.panPreviewBack.BackgroundImage = Nothing
        Me.panPreviewBack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panPreviewBack.Controls.Add(Me.WebBrowser1)
        Me.panPreviewBack.Font = Nothing
        Me.panPreviewBack.Name = "panPreviewBack"
        Me.ToolTip1.SetToolTip(Me.panPreviewBack, resources.GetString("panPreviewBack.ToolTip"))
        '
        'WebBrowser1
        '
        Me.WebBrowser1.AccessibleDescription = Nothing
        Me.WebBrowser1.AccessibleName = Nothing
        Me.WebBrowser1.AllowWebBrowserDrop = False
        resources.ApplyResources(Me.WebBrowser1, "WebBrowser1")
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScrollBarsEnabled = False
        Me.ToolTip1.SetToolTip(Me.WebBrowser1, resources.GetString("WebBrowser1.ToolTip"))
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "")
        Me.ImageUtilList.Images.SetKeyName(1, "")
        Me.ImageUtilList.Images.SetKeyName(2, "")
        Me.ImageUtilList.Images.SetKeyName(3, "")
        Me.ImageUtilList.Images.SetKeyName(4, "")
        Me.ImageUtilList.Images.SetKeyName(5, "")
        '
        'TextBoxAddress
        '
        Me.TextBoxAddress.AccessibleDescription = Nothing
        Me.TextBoxAddress.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBoxAddress, "TextBoxAddress")
        Me.TextBoxAddress.BackgroundImage = Nothing
        Me.TextBoxAddress.Font = Nothing
        Me.TextBoxAddress.Name = "TextBoxAddress"
        Me.ToolTip1.SetToolTip(Me.TextBoxAddress, resources.GetString("TextBoxAddress.ToolTip"))
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = Nothing
        Me.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.TextBoxAddress)
        Me.Panel1.Font = Nothing
        Me.Panel1.Name = "Panel1"
        Me.ToolTip1.SetToolTip(Me.Panel1, resources.GetString("Panel1.ToolTip"))
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'TabGoogleMap
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.panPreviewBack)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "TabGoogleMap"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.panPreviewBack.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TextBoxAddress As System.Windows.Forms.TextBox
    Friend WithEvents panPreviewBack As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
