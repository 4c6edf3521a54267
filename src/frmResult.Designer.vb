<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmResult
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResult))
        Me.lblWait = New System.Windows.Forms.Label()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.lblAfter = New System.Windows.Forms.Label()
        Me.txtIDNafter = New System.Windows.Forms.TextBox()
        Me.txtIDNbefore = New System.Windows.Forms.TextBox()
        Me.lblUpdateResult = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblChecking = New System.Windows.Forms.Label()
        Me.lblResult = New System.Windows.Forms.Label()
        Me.lblBeofre = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblWait
        '
        Me.lblWait.AccessibleDescription = Nothing
        Me.lblWait.AccessibleName = Nothing
        resources.ApplyResources(Me.lblWait, "lblWait")
        Me.lblWait.Name = "lblWait"
        '
        'lblCount
        '
        Me.lblCount.AccessibleDescription = Nothing
        Me.lblCount.AccessibleName = Nothing
        resources.ApplyResources(Me.lblCount, "lblCount")
        Me.lblCount.Name = "lblCount"
        '
        'lblAfter
        '
        Me.lblAfter.AccessibleDescription = Nothing
        Me.lblAfter.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAfter, "lblAfter")
        Me.lblAfter.Font = Nothing
        Me.lblAfter.Name = "lblAfter"
        '
        'txtIDNafter
        '
        Me.txtIDNafter.AccessibleDescription = Nothing
        Me.txtIDNafter.AccessibleName = Nothing
        resources.ApplyResources(Me.txtIDNafter, "txtIDNafter")
        Me.txtIDNafter.BackgroundImage = Nothing
        Me.txtIDNafter.Font = Nothing
        Me.txtIDNafter.Name = "txtIDNafter"
        Me.txtIDNafter.ReadOnly = True
        Me.txtIDNafter.TabStop = False
        '
        'txtIDNbefore
        '
        Me.txtIDNbefore.AccessibleDescription = Nothing
        Me.txtIDNbefore.AccessibleName = Nothing
        resources.ApplyResources(Me.txtIDNbefore, "txtIDNbefore")
        Me.txtIDNbefore.BackgroundImage = Nothing
        Me.txtIDNbefore.Font = Nothing
        Me.txtIDNbefore.Name = "txtIDNbefore"
        Me.txtIDNbefore.ReadOnly = True
        Me.txtIDNbefore.TabStop = False
        '
        'lblUpdateResult
        '
        Me.lblUpdateResult.AccessibleDescription = Nothing
        Me.lblUpdateResult.AccessibleName = Nothing
        resources.ApplyResources(Me.lblUpdateResult, "lblUpdateResult")
        Me.lblUpdateResult.Name = "lblUpdateResult"
        '
        'btnOK
        '
        Me.btnOK.AccessibleDescription = Nothing
        Me.btnOK.AccessibleName = Nothing
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.BackgroundImage = Nothing
        Me.btnOK.Font = Nothing
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblChecking
        '
        Me.lblChecking.AccessibleDescription = Nothing
        Me.lblChecking.AccessibleName = Nothing
        resources.ApplyResources(Me.lblChecking, "lblChecking")
        Me.lblChecking.Name = "lblChecking"
        '
        'lblResult
        '
        Me.lblResult.AccessibleDescription = Nothing
        Me.lblResult.AccessibleName = Nothing
        resources.ApplyResources(Me.lblResult, "lblResult")
        Me.lblResult.Name = "lblResult"
        '
        'lblBeofre
        '
        Me.lblBeofre.AccessibleDescription = Nothing
        Me.lblBeofre.AccessibleName = Nothing
        resources.ApplyResources(Me.lblBeofre, "lblBeofre")
        Me.lblBeofre.Font = Nothing
        Me.lblBeofre.Name = "lblBeofre"
        '
        'frmResult
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.ControlBox = False
        Me.Controls.Add(Me.lblResult)
        Me.Controls.Add(Me.lblChecking)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblUpdateResult)
        Me.Controls.Add(Me.txtIDNbefore)
        Me.Controls.Add(Me.txtIDNafter)
        Me.Controls.Add(Me.lblBeofre)
        Me.Controls.Add(Me.lblAfter)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.lblWait)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.Name = "frmResult"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents lblAfter As System.Windows.Forms.Label
    Friend WithEvents txtIDNafter As System.Windows.Forms.TextBox
    Friend WithEvents txtIDNbefore As System.Windows.Forms.TextBox
    Friend WithEvents lblUpdateResult As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblChecking As System.Windows.Forms.Label
    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents lblBeofre As System.Windows.Forms.Label
End Class
