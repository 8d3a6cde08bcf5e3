<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShootDist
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblInstBegin = New System.Windows.Forms.Label()
        Me.lblInstEnd = New System.Windows.Forms.Label()
        Me.lblRefBegin = New System.Windows.Forms.Label()
        Me.lblRefEnd = New System.Windows.Forms.Label()
        Me.lblTriHt = New System.Windows.Forms.Label()
        Me.lblTemp = New System.Windows.Forms.Label()
        Me.lblPress = New System.Windows.Forms.Label()
        Me.lblHumid = New System.Windows.Forms.Label()
        Me.lblComp = New System.Windows.Forms.Label()
        Me.lblDistance = New System.Windows.Forms.Label()
        Me.lblReplications = New System.Windows.Forms.Label()
        Me.txtTriHtFrom = New System.Windows.Forms.TextBox()
        Me.txtTriHtTo = New System.Windows.Forms.TextBox()
        Me.txtTempFromBefore = New System.Windows.Forms.TextBox()
        Me.txtTempFromAfter = New System.Windows.Forms.TextBox()
        Me.txtTempToBefore = New System.Windows.Forms.TextBox()
        Me.txtTempToAfter = New System.Windows.Forms.TextBox()
        Me.txtPressFromBefore = New System.Windows.Forms.TextBox()
        Me.txtPressFromAfter = New System.Windows.Forms.TextBox()
        Me.txtPressToBefore = New System.Windows.Forms.TextBox()
        Me.txtPressToAfter = New System.Windows.Forms.TextBox()
        Me.txtHumidFromBefore = New System.Windows.Forms.TextBox()
        Me.txtHumidFromAfter = New System.Windows.Forms.TextBox()
        Me.txtHumidToBefore = New System.Windows.Forms.TextBox()
        Me.txtHumidToAfter = New System.Windows.Forms.TextBox()
        Me.txtComp = New System.Windows.Forms.TextBox()
        Me.txtCorrSlopeDist = New System.Windows.Forms.TextBox()
        Me.txtReplications = New System.Windows.Forms.TextBox()
        Me.btnShoot = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblInstBegin
        '
        Me.lblInstBegin.Location = New System.Drawing.Point(150, 10)
        Me.lblInstBegin.Name = "lblInstBegin"
        Me.lblInstBegin.Size = New System.Drawing.Size(90, 20)
        Me.lblInstBegin.Text = "INST BEGIN"
        '
        'lblInstEnd
        '
        Me.lblInstEnd.Location = New System.Drawing.Point(250, 10)
        Me.lblInstEnd.Name = "lblInstEnd"
        Me.lblInstEnd.Size = New System.Drawing.Size(90, 20)
        Me.lblInstEnd.Text = "INST END"
        '
        'lblRefBegin
        '
        Me.lblRefBegin.Location = New System.Drawing.Point(350, 10)
        Me.lblRefBegin.Name = "lblRefBegin"
        Me.lblRefBegin.Size = New System.Drawing.Size(90, 20)
        Me.lblRefBegin.Text = "REFL BEGIN"
        '
        'lblRefEnd
        '
        Me.lblRefEnd.Location = New System.Drawing.Point(450, 10)
        Me.lblRefEnd.Name = "lblRefEnd"
        Me.lblRefEnd.Size = New System.Drawing.Size(90, 20)
        Me.lblRefEnd.Text = "REFL END"
        '
        'lblTriHt
        '
        Me.lblTriHt.Location = New System.Drawing.Point(10, 38)
        Me.lblTriHt.Name = "lblTriHt"
        Me.lblTriHt.Size = New System.Drawing.Size(130, 20)
        Me.lblTriHt.Text = "TRIBRACH HT"
        '
        'lblTemp
        '
        Me.lblTemp.Location = New System.Drawing.Point(10, 68)
        Me.lblTemp.Name = "lblTemp"
        Me.lblTemp.Size = New System.Drawing.Size(130, 20)
        Me.lblTemp.Text = "TEMP"
        '
        'lblPress
        '
        Me.lblPress.Location = New System.Drawing.Point(10, 98)
        Me.lblPress.Name = "lblPress"
        Me.lblPress.Size = New System.Drawing.Size(130, 20)
        Me.lblPress.Text = "PRESS"
        '
        'lblHumid
        '
        Me.lblHumid.Location = New System.Drawing.Point(10, 128)
        Me.lblHumid.Name = "lblHumid"
        Me.lblHumid.Size = New System.Drawing.Size(130, 20)
        Me.lblHumid.Text = "HUMIDITY %"
        '
        'lblComp
        '
        Me.lblComp.Location = New System.Drawing.Point(10, 160)
        Me.lblComp.Name = "lblComp"
        Me.lblComp.Size = New System.Drawing.Size(130, 20)
        Me.lblComp.Text = "COMPLETED"
        '
        'lblDistance
        '
        Me.lblDistance.Location = New System.Drawing.Point(10, 345)
        Me.lblDistance.Name = "lblDistance"
        Me.lblDistance.Size = New System.Drawing.Size(190, 20)
        Me.lblDistance.Text = "CORRECTED SLOPE DIST"
        '
        'lblReplications
        '
        Me.lblReplications.Location = New System.Drawing.Point(340, 345)
        Me.lblReplications.Name = "lblReplications"
        Me.lblReplications.Size = New System.Drawing.Size(110, 20)
        Me.lblReplications.Text = "REPLICATIONS"
        '
        'txtTriHtFrom
        '
        Me.txtTriHtFrom.Location = New System.Drawing.Point(150, 35)
        Me.txtTriHtFrom.Name = "txtTriHtFrom"
        Me.txtTriHtFrom.Size = New System.Drawing.Size(90, 20)
        Me.txtTriHtFrom.TabIndex = 0
        '
        'txtTriHtTo
        '
        Me.txtTriHtTo.Location = New System.Drawing.Point(350, 35)
        Me.txtTriHtTo.Name = "txtTriHtTo"
        Me.txtTriHtTo.Size = New System.Drawing.Size(90, 20)
        Me.txtTriHtTo.TabIndex = 1
        '
        'txtTempFromBefore
        '
        Me.txtTempFromBefore.Location = New System.Drawing.Point(150, 65)
        Me.txtTempFromBefore.Name = "txtTempFromBefore"
        Me.txtTempFromBefore.Size = New System.Drawing.Size(90, 20)
        Me.txtTempFromBefore.TabIndex = 2
        '
        'txtTempFromAfter
        '
        Me.txtTempFromAfter.Location = New System.Drawing.Point(250, 65)
        Me.txtTempFromAfter.Name = "txtTempFromAfter"
        Me.txtTempFromAfter.Size = New System.Drawing.Size(90, 20)
        Me.txtTempFromAfter.TabIndex = 3
        '
        'txtTempToBefore
        '
        Me.txtTempToBefore.Location = New System.Drawing.Point(350, 65)
        Me.txtTempToBefore.Name = "txtTempToBefore"
        Me.txtTempToBefore.Size = New System.Drawing.Size(90, 20)
        Me.txtTempToBefore.TabIndex = 4
        '
        'txtTempToAfter
        '
        Me.txtTempToAfter.Location = New System.Drawing.Point(450, 65)
        Me.txtTempToAfter.Name = "txtTempToAfter"
        Me.txtTempToAfter.Size = New System.Drawing.Size(90, 20)
        Me.txtTempToAfter.TabIndex = 5
        '
        'txtPressFromBefore
        '
        Me.txtPressFromBefore.Location = New System.Drawing.Point(150, 95)
        Me.txtPressFromBefore.Name = "txtPressFromBefore"
        Me.txtPressFromBefore.Size = New System.Drawing.Size(90, 20)
        Me.txtPressFromBefore.TabIndex = 6
        '
        'txtPressFromAfter
        '
        Me.txtPressFromAfter.Location = New System.Drawing.Point(250, 95)
        Me.txtPressFromAfter.Name = "txtPressFromAfter"
        Me.txtPressFromAfter.Size = New System.Drawing.Size(90, 20)
        Me.txtPressFromAfter.TabIndex = 7
        '
        'txtPressToBefore
        '
        Me.txtPressToBefore.Location = New System.Drawing.Point(350, 95)
        Me.txtPressToBefore.Name = "txtPressToBefore"
        Me.txtPressToBefore.Size = New System.Drawing.Size(90, 20)
        Me.txtPressToBefore.TabIndex = 8
        '
        'txtPressToAfter
        '
        Me.txtPressToAfter.Location = New System.Drawing.Point(450, 95)
        Me.txtPressToAfter.Name = "txtPressToAfter"
        Me.txtPressToAfter.Size = New System.Drawing.Size(90, 20)
        Me.txtPressToAfter.TabIndex = 9
        '
        'txtHumidFromBefore
        '
        Me.txtHumidFromBefore.Location = New System.Drawing.Point(150, 125)
        Me.txtHumidFromBefore.Name = "txtHumidFromBefore"
        Me.txtHumidFromBefore.Size = New System.Drawing.Size(90, 20)
        Me.txtHumidFromBefore.TabIndex = 10
        '
        'txtHumidFromAfter
        '
        Me.txtHumidFromAfter.Location = New System.Drawing.Point(250, 125)
        Me.txtHumidFromAfter.Name = "txtHumidFromAfter"
        Me.txtHumidFromAfter.Size = New System.Drawing.Size(90, 20)
        Me.txtHumidFromAfter.TabIndex = 11
        '
        'txtHumidToBefore
        '
        Me.txtHumidToBefore.Location = New System.Drawing.Point(350, 125)
        Me.txtHumidToBefore.Name = "txtHumidToBefore"
        Me.txtHumidToBefore.Size = New System.Drawing.Size(90, 20)
        Me.txtHumidToBefore.TabIndex = 12
        '
        'txtHumidToAfter
        '
        Me.txtHumidToAfter.Location = New System.Drawing.Point(450, 125)
        Me.txtHumidToAfter.Name = "txtHumidToAfter"
        Me.txtHumidToAfter.Size = New System.Drawing.Size(90, 20)
        Me.txtHumidToAfter.TabIndex = 13
        '
        'txtComp
        '
        Me.txtComp.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.txtComp.Location = New System.Drawing.Point(10, 180)
        Me.txtComp.Multiline = True
        Me.txtComp.Name = "txtComp"
        Me.txtComp.ReadOnly = True
        Me.txtComp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComp.Size = New System.Drawing.Size(530, 150)
        Me.txtComp.TabStop = False
        '
        'txtCorrSlopeDist
        '
        Me.txtCorrSlopeDist.Location = New System.Drawing.Point(200, 342)
        Me.txtCorrSlopeDist.Name = "txtCorrSlopeDist"
        Me.txtCorrSlopeDist.ReadOnly = True
        Me.txtCorrSlopeDist.Size = New System.Drawing.Size(110, 20)
        Me.txtCorrSlopeDist.TabStop = False
        '
        'txtReplications
        '
        Me.txtReplications.Location = New System.Drawing.Point(460, 342)
        Me.txtReplications.Name = "txtReplications"
        Me.txtReplications.ReadOnly = True
        Me.txtReplications.Size = New System.Drawing.Size(50, 20)
        Me.txtReplications.TabStop = False
        '
        'btnShoot
        '
        Me.btnShoot.Location = New System.Drawing.Point(10, 380)
        Me.btnShoot.Name = "btnShoot"
        Me.btnShoot.Size = New System.Drawing.Size(230, 30)
        Me.btnShoot.TabIndex = 14
        Me.btnShoot.Text = "SHOOT"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(250, 380)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(140, 30)
        Me.btnOK.TabIndex = 15
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(400, 380)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(140, 30)
        Me.btnCancel.TabIndex = 16
        Me.btnCancel.Text = "CANCEL"
        '
        'frmShootDist
        '
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(560, 420)
        Me.Controls.Add(Me.lblInstBegin)
        Me.Controls.Add(Me.lblInstEnd)
        Me.Controls.Add(Me.lblRefBegin)
        Me.Controls.Add(Me.lblRefEnd)
        Me.Controls.Add(Me.lblTriHt)
        Me.Controls.Add(Me.lblTemp)
        Me.Controls.Add(Me.lblPress)
        Me.Controls.Add(Me.lblHumid)
        Me.Controls.Add(Me.lblComp)
        Me.Controls.Add(Me.lblDistance)
        Me.Controls.Add(Me.lblReplications)
        Me.Controls.Add(Me.txtTriHtFrom)
        Me.Controls.Add(Me.txtTriHtTo)
        Me.Controls.Add(Me.txtTempFromBefore)
        Me.Controls.Add(Me.txtTempFromAfter)
        Me.Controls.Add(Me.txtTempToBefore)
        Me.Controls.Add(Me.txtTempToAfter)
        Me.Controls.Add(Me.txtPressFromBefore)
        Me.Controls.Add(Me.txtPressFromAfter)
        Me.Controls.Add(Me.txtPressToBefore)
        Me.Controls.Add(Me.txtPressToAfter)
        Me.Controls.Add(Me.txtHumidFromBefore)
        Me.Controls.Add(Me.txtHumidFromAfter)
        Me.Controls.Add(Me.txtHumidToBefore)
        Me.Controls.Add(Me.txtHumidToAfter)
        Me.Controls.Add(Me.txtComp)
        Me.Controls.Add(Me.txtCorrSlopeDist)
        Me.Controls.Add(Me.txtReplications)
        Me.Controls.Add(Me.btnShoot)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmShootDist"
        Me.Text = "Measure"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblInstBegin As System.Windows.Forms.Label
    Friend WithEvents lblInstEnd As System.Windows.Forms.Label
    Friend WithEvents lblRefBegin As System.Windows.Forms.Label
    Friend WithEvents lblRefEnd As System.Windows.Forms.Label
    Friend WithEvents lblTriHt As System.Windows.Forms.Label
    Friend WithEvents lblTemp As System.Windows.Forms.Label
    Friend WithEvents lblPress As System.Windows.Forms.Label
    Friend WithEvents lblHumid As System.Windows.Forms.Label
    Friend WithEvents lblComp As System.Windows.Forms.Label
    Friend WithEvents lblDistance As System.Windows.Forms.Label
    Friend WithEvents lblReplications As System.Windows.Forms.Label
    Friend WithEvents txtTriHtFrom As System.Windows.Forms.TextBox
    Friend WithEvents txtTriHtTo As System.Windows.Forms.TextBox
    Friend WithEvents txtTempFromBefore As System.Windows.Forms.TextBox
    Friend WithEvents txtTempFromAfter As System.Windows.Forms.TextBox
    Friend WithEvents txtTempToBefore As System.Windows.Forms.TextBox
    Friend WithEvents txtTempToAfter As System.Windows.Forms.TextBox
    Friend WithEvents txtPressFromBefore As System.Windows.Forms.TextBox
    Friend WithEvents txtPressFromAfter As System.Windows.Forms.TextBox
    Friend WithEvents txtPressToBefore As System.Windows.Forms.TextBox
    Friend WithEvents txtPressToAfter As System.Windows.Forms.TextBox
    Friend WithEvents txtHumidFromBefore As System.Windows.Forms.TextBox
    Friend WithEvents txtHumidFromAfter As System.Windows.Forms.TextBox
    Friend WithEvents txtHumidToBefore As System.Windows.Forms.TextBox
    Friend WithEvents txtHumidToAfter As System.Windows.Forms.TextBox
    Friend WithEvents txtComp As System.Windows.Forms.TextBox
    Friend WithEvents txtCorrSlopeDist As System.Windows.Forms.TextBox
    Friend WithEvents txtReplications As System.Windows.Forms.TextBox
    Friend WithEvents btnShoot As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
