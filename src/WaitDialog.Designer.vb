Imports System.ComponentModel

Partial Class WaitDialog
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Loading = New SyveVel.MRG.Controls.UI.LoadingCircle()
        Me.SuspendLayout()
        '
        'Loading
        '
        Me.Loading.Active = True
        Me.Loading.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Loading.BackColor = System.Drawing.Color.White
        Me.Loading.Color = System.Drawing.Color.DarkGray
        Me.Loading.InnerCircleRadius = 17
        Me.Loading.Location = New System.Drawing.Point(320, 173)
        Me.Loading.Name = "Loading"
        Me.Loading.NumberSpoke = 12
        Me.Loading.OuterCircleRadius = 35
        Me.Loading.RotationSpeed = 100
        Me.Loading.Size = New System.Drawing.Size(97, 97)
        Me.Loading.SpokeThickness = 8
        Me.Loading.StylePreset = SyveVel.MRG.Controls.UI.LoadingCircle.StylePresets.MacOSX
        Me.Loading.TabIndex = 0
        Me.Loading.Text = "LoadingCircle1"
        '
        'WaitDialog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.Loading)
        Me.Name = "WaitDialog"
        Me.Size = New System.Drawing.Size(742, 481)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Loading As SyveVel.MRG.Controls.UI.LoadingCircle
End Class
