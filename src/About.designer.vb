<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class About
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(About))
        Me.abouttb = New System.Windows.Forms.RichTextBox
        Me.backbtn = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'abouttb
        '
        Me.abouttb.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abouttb.Location = New System.Drawing.Point(12, 12)
        Me.abouttb.Name = "abouttb"
        Me.abouttb.Size = New System.Drawing.Size(462, 353)
        Me.abouttb.TabIndex = 0
        Me.abouttb.Text = resources.GetString("abouttb.Text")
        '
        'backbtn
        '
        Me.backbtn.Location = New System.Drawing.Point(12, 371)
        Me.backbtn.Name = "backbtn"
        Me.backbtn.Size = New System.Drawing.Size(63, 20)
        Me.backbtn.TabIndex = 1
        Me.backbtn.Text = "<< Back"
        Me.backbtn.UseVisualStyleBackColor = True
        '
        'About
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(486, 394)
        Me.Controls.Add(Me.backbtn)
        Me.Controls.Add(Me.abouttb)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "About"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents abouttb As System.Windows.Forms.RichTextBox
    Friend WithEvents backbtn As System.Windows.Forms.Button
End Class
