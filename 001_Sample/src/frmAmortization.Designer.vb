Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmAmortization
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents lsvItems As System.Windows.Forms.ListView
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAmortization))
    Me.components = New System.ComponentModel.Container()
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
    Me.lsvItems = New System.Windows.Forms.ListView
    Me.SuspendLayout()
    Me.ToolTip1.Active = True
    Me.Text = "Amortization"
    Me.ClientSize = New System.Drawing.Size(470, 310)
    Me.Location = New System.Drawing.Point(4, 23)
    Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
    Me.ControlBox = True
    Me.Enabled = True
    Me.KeyPreview = False
    Me.MaximizeBox = True
    Me.MinimizeBox = True
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ShowInTaskbar = True
    Me.HelpButton = False
    Me.WindowState = System.Windows.Forms.FormWindowState.Normal
    Me.Name = "frmAmortization"
    Me.lsvItems.Size = New System.Drawing.Size(455, 299)
    Me.lsvItems.Location = New System.Drawing.Point(4, 4)
    Me.lsvItems.TabIndex = 0
    Me.lsvItems.LabelWrap = True
    Me.lsvItems.HideSelection = True
    Me.lsvItems.FullRowSelect = True
    Me.lsvItems.ForeColor = System.Drawing.SystemColors.WindowText
    Me.lsvItems.BackColor = System.Drawing.SystemColors.Window
    Me.lsvItems.LabelEdit = True
    Me.lsvItems.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lsvItems.Name = "lsvItems"
    Me.Controls.Add(lsvItems)
    Me.ResumeLayout(False)
    Me.PerformLayout()
  End Sub
#End Region 
End Class
