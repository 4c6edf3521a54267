<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LangSel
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LangSel))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnJapanese = New System.Windows.Forms.Button()
        Me.btnEnglish = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnJapanese
        '
        resources.ApplyResources(Me.btnJapanese, "btnJapanese")
        Me.btnJapanese.Name = "btnJapanese"
        Me.btnJapanese.UseVisualStyleBackColor = True
        '
        'btnEnglish
        '
        resources.ApplyResources(Me.btnEnglish, "btnEnglish")
        Me.btnEnglish.Name = "btnEnglish"
        Me.btnEnglish.UseVisualStyleBackColor = True
        '
        'LangSel
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnEnglish)
        Me.Controls.Add(Me.btnJapanese)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "LangSel"
        Me.ShowIcon = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnJapanese As System.Windows.Forms.Button
    Friend WithEvents btnEnglish As System.Windows.Forms.Button

End Class
