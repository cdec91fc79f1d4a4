<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSwConfig
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSwConfig))
    Me.lstModules = New System.Windows.Forms.CheckedListBox()
    Me.Label11 = New System.Windows.Forms.Label()
    Me.cmdApply = New System.Windows.Forms.Button()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.cmbSessions = New System.Windows.Forms.ComboBox()
    Me.lstModulesCheckAll = New System.Windows.Forms.CheckBox()
    Me.ModulesBaseSet = New System.Windows.Forms.Label()
    Me.cmdApplyLicence = New System.Windows.Forms.Button()
    Me.txtLicence = New DORVADEX.DorvadexTextBox()
    Me.lblLicenceText3 = New System.Windows.Forms.Label()
    Me.linkInfoWebsite = New System.Windows.Forms.LinkLabel()
    Me.linkInfoNumber = New System.Windows.Forms.LinkLabel()
    Me.lblLicenceText4 = New System.Windows.Forms.Label()
    Me.logoM2 = New System.Windows.Forms.PictureBox()
    Me.lblLicenceText1 = New System.Windows.Forms.Label()
    Me.lblLicenceText2 = New System.Windows.Forms.Label()
    Me.lblLicenceQuestion1 = New System.Windows.Forms.Label()
    Me.lblLicenceQuestion2 = New System.Windows.Forms.Label()
    Me.linkInfoEmail = New System.Windows.Forms.LinkLabel()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.lblLicenceText5 = New System.Windows.Forms.Label()
    CType(Me.logoM2, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'lstModules
    '
    Me.lstModules.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lstModules.Enabled = False
    Me.lstModules.FormattingEnabled = True
    Me.lstModules.IntegralHeight = False
    Me.lstModules.Location = New System.Drawing.Point(13, 44)
    Me.lstModules.Margin = New System.Windows.Forms.Padding(4)
    Me.lstModules.Name = "lstModules"
    Me.lstModules.Size = New System.Drawing.Size(531, 455)
    Me.lstModules.TabIndex = 0
    Me.lstModules.TabStop = False
    '
    'Label11
    '
    Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.Label11.AutoSize = True
    Me.Label11.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label11.Location = New System.Drawing.Point(13, 552)
    Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label11.Name = "Label11"
    Me.Label11.Size = New System.Drawing.Size(55, 17)
    Me.Label11.TabIndex = 2
    Me.Label11.Text = "Sessioni"
    '
    'cmdApply
    '
    Me.cmdApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdApply.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdApply.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdApply.Location = New System.Drawing.Point(390, 544)
    Me.cmdApply.Margin = New System.Windows.Forms.Padding(4)
    Me.cmdApply.Name = "cmdApply"
    Me.cmdApply.Size = New System.Drawing.Size(154, 33)
    Me.cmdApply.TabIndex = 4
    Me.cmdApply.TabStop = False
    Me.cmdApply.Text = "Applica e salva"
    Me.cmdApply.Visible = False
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(9, 12)
    Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(133, 21)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "Moduli abilitati:"
    '
    'cmbSessions
    '
    Me.cmbSessions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.cmbSessions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbSessions.Enabled = False
    Me.cmbSessions.FormattingEnabled = True
    Me.cmbSessions.Location = New System.Drawing.Point(84, 548)
    Me.cmbSessions.Name = "cmbSessions"
    Me.cmbSessions.Size = New System.Drawing.Size(72, 25)
    Me.cmbSessions.TabIndex = 3
    '
    'lstModulesCheckAll
    '
    Me.lstModulesCheckAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lstModulesCheckAll.AutoSize = True
    Me.lstModulesCheckAll.Location = New System.Drawing.Point(364, 12)
    Me.lstModulesCheckAll.Name = "lstModulesCheckAll"
    Me.lstModulesCheckAll.Size = New System.Drawing.Size(182, 21)
    Me.lstModulesCheckAll.TabIndex = 5
    Me.lstModulesCheckAll.TabStop = False
    Me.lstModulesCheckAll.Text = "Seleziona/deseleziona tutti"
    Me.lstModulesCheckAll.UseVisualStyleBackColor = True
    Me.lstModulesCheckAll.Visible = False
    '
    'ModulesBaseSet
    '
    Me.ModulesBaseSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ModulesBaseSet.AutoSize = True
    Me.ModulesBaseSet.Cursor = System.Windows.Forms.Cursors.Hand
    Me.ModulesBaseSet.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ModulesBaseSet.Location = New System.Drawing.Point(217, 13)
    Me.ModulesBaseSet.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.ModulesBaseSet.Name = "ModulesBaseSet"
    Me.ModulesBaseSet.Size = New System.Drawing.Size(131, 17)
    Me.ModulesBaseSet.TabIndex = 6
    Me.ModulesBaseSet.Text = "Imposta moduli base"
    Me.ModulesBaseSet.Visible = False
    '
    'cmdApplyLicence
    '
    Me.cmdApplyLicence.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdApplyLicence.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdApplyLicence.Location = New System.Drawing.Point(389, 505)
    Me.cmdApplyLicence.Margin = New System.Windows.Forms.Padding(4)
    Me.cmdApplyLicence.Name = "cmdApplyLicence"
    Me.cmdApplyLicence.Size = New System.Drawing.Size(154, 33)
    Me.cmdApplyLicence.TabIndex = 7
    Me.cmdApplyLicence.TabStop = False
    Me.cmdApplyLicence.Text = "Applica Licenza"
    '
    'txtLicence
    '
    Me.txtLicence.Location = New System.Drawing.Point(13, 510)
    Me.txtLicence.MarginRight = 0
    Me.txtLicence.Name = "txtLicence"
    Me.txtLicence.Size = New System.Drawing.Size(369, 25)
    Me.txtLicence.TabIndex = 8
    '
    'lblLicenceText3
    '
    Me.lblLicenceText3.AutoSize = True
    Me.lblLicenceText3.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLicenceText3.Location = New System.Drawing.Point(13, 285)
    Me.lblLicenceText3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblLicenceText3.Name = "lblLicenceText3"
    Me.lblLicenceText3.Size = New System.Drawing.Size(308, 17)
    Me.lblLicenceText3.TabIndex = 9
    Me.lblLicenceText3.Text = "Puoi contattare la Fabrikam attraverso il sito web "
    Me.lblLicenceText3.Visible = False
    '
    'linkInfoWebsite
    '
    Me.linkInfoWebsite.AutoSize = True
    Me.linkInfoWebsite.Location = New System.Drawing.Point(311, 284)
    Me.linkInfoWebsite.Name = "linkInfoWebsite"
    Me.linkInfoWebsite.Size = New System.Drawing.Size(76, 17)
    Me.linkInfoWebsite.TabIndex = 10
    Me.linkInfoWebsite.TabStop = True
    Me.linkInfoWebsite.Text = "fabrikam.example"
    Me.linkInfoWebsite.Visible = False
    '
    'linkInfoNumber
    '
    Me.linkInfoNumber.AutoSize = True
    Me.linkInfoNumber.Location = New System.Drawing.Point(141, 307)
    Me.linkInfoNumber.Name = "linkInfoNumber"
    Me.linkInfoNumber.Size = New System.Drawing.Size(82, 17)
    Me.linkInfoNumber.TabIndex = 13
    Me.linkInfoNumber.TabStop = True
    Me.linkInfoNumber.Text = "0100 000000"
    Me.linkInfoNumber.Visible = False
    '
    'lblLicenceText4
    '
    Me.lblLicenceText4.AutoSize = True
    Me.lblLicenceText4.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLicenceText4.Location = New System.Drawing.Point(13, 308)
    Me.lblLicenceText4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblLicenceText4.Name = "lblLicenceText4"
    Me.lblLicenceText4.Size = New System.Drawing.Size(137, 17)
    Me.lblLicenceText4.TabIndex = 12
    Me.lblLicenceText4.Text = "Chiamando il numero "
    Me.lblLicenceText4.Visible = False
    '
    'logoM2
    '
    Me.logoM2.Image = CType(resources.GetObject("logoM2.Image"), System.Drawing.Image)
    Me.logoM2.Location = New System.Drawing.Point(192, 5)
    Me.logoM2.Name = "logoM2"
    Me.logoM2.Size = New System.Drawing.Size(156, 108)
    Me.logoM2.TabIndex = 14
    Me.logoM2.TabStop = False
    Me.logoM2.Visible = False
    '
    'lblLicenceText1
    '
    Me.lblLicenceText1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLicenceText1.Location = New System.Drawing.Point(13, 124)
    Me.lblLicenceText1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblLicenceText1.Name = "lblLicenceText1"
    Me.lblLicenceText1.Size = New System.Drawing.Size(530, 18)
    Me.lblLicenceText1.TabIndex = 15
    Me.lblLicenceText1.Text = "La licenza di questa installazione di BEE.P è scaduta."
    Me.lblLicenceText1.Visible = False
    '
    'lblLicenceText2
    '
    Me.lblLicenceText2.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLicenceText2.Location = New System.Drawing.Point(13, 142)
    Me.lblLicenceText2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblLicenceText2.Name = "lblLicenceText2"
    Me.lblLicenceText2.Size = New System.Drawing.Size(530, 18)
    Me.lblLicenceText2.TabIndex = 16
    Me.lblLicenceText2.Text = "Per utilizzare il software è necessario inserirne una valida."
    Me.lblLicenceText2.Visible = False
    '
    'lblLicenceQuestion1
    '
    Me.lblLicenceQuestion1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLicenceQuestion1.Location = New System.Drawing.Point(13, 179)
    Me.lblLicenceQuestion1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblLicenceQuestion1.Name = "lblLicenceQuestion1"
    Me.lblLicenceQuestion1.Size = New System.Drawing.Size(530, 18)
    Me.lblLicenceQuestion1.TabIndex = 18
    Me.lblLicenceQuestion1.Text = "Sei in possesso di una licenza?"
    Me.lblLicenceQuestion1.Visible = False
    '
    'lblLicenceQuestion2
    '
    Me.lblLicenceQuestion2.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLicenceQuestion2.Location = New System.Drawing.Point(13, 262)
    Me.lblLicenceQuestion2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblLicenceQuestion2.Name = "lblLicenceQuestion2"
    Me.lblLicenceQuestion2.Size = New System.Drawing.Size(530, 18)
    Me.lblLicenceQuestion2.TabIndex = 19
    Me.lblLicenceQuestion2.Text = "Hai bisogno di una licenza?"
    Me.lblLicenceQuestion2.Visible = False
    '
    'linkInfoEmail
    '
    Me.linkInfoEmail.AutoSize = True
    Me.linkInfoEmail.Location = New System.Drawing.Point(346, 307)
    Me.linkInfoEmail.Name = "linkInfoEmail"
    Me.linkInfoEmail.Size = New System.Drawing.Size(110, 17)
    Me.linkInfoEmail.TabIndex = 21
    Me.linkInfoEmail.TabStop = True
    Me.linkInfoEmail.Text = "info@fabrikam.example"
    Me.linkInfoEmail.Visible = False
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label2.Location = New System.Drawing.Point(13, 333)
    Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(0, 17)
    Me.Label2.TabIndex = 20
    Me.Label2.Visible = False
    '
    'lblLicenceText5
    '
    Me.lblLicenceText5.AutoSize = True
    Me.lblLicenceText5.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLicenceText5.Location = New System.Drawing.Point(217, 308)
    Me.lblLicenceText5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblLicenceText5.Name = "lblLicenceText5"
    Me.lblLicenceText5.Size = New System.Drawing.Size(133, 17)
    Me.lblLicenceText5.TabIndex = 22
    Me.lblLicenceText5.Text = "o inviando una mail a"
    Me.lblLicenceText5.Visible = False
    '
    'frmSwConfig
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.White
    Me.ClientSize = New System.Drawing.Size(557, 590)
    Me.Controls.Add(Me.lblLicenceText5)
    Me.Controls.Add(Me.linkInfoEmail)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.lblLicenceQuestion2)
    Me.Controls.Add(Me.lblLicenceQuestion1)
    Me.Controls.Add(Me.lblLicenceText2)
    Me.Controls.Add(Me.lblLicenceText1)
    Me.Controls.Add(Me.logoM2)
    Me.Controls.Add(Me.linkInfoNumber)
    Me.Controls.Add(Me.lblLicenceText4)
    Me.Controls.Add(Me.linkInfoWebsite)
    Me.Controls.Add(Me.lblLicenceText3)
    Me.Controls.Add(Me.txtLicence)
    Me.Controls.Add(Me.cmdApplyLicence)
    Me.Controls.Add(Me.cmbSessions)
    Me.Controls.Add(Me.ModulesBaseSet)
    Me.Controls.Add(Me.lstModulesCheckAll)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.cmdApply)
    Me.Controls.Add(Me.lstModules)
    Me.Controls.Add(Me.Label11)
    Me.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
    Me.KeyPreview = True
    Me.Margin = New System.Windows.Forms.Padding(4)
    Me.Name = "frmSwConfig"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Configurazione software"
    CType(Me.logoM2, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents cmdApply As System.Windows.Forms.Button
  Friend WithEvents lstModulesCheckAll As System.Windows.Forms.CheckBox
  Friend WithEvents ModulesBaseSet As System.Windows.Forms.Label
  Public WithEvents lstModules As System.Windows.Forms.CheckedListBox
  Public WithEvents Label1 As System.Windows.Forms.Label
  Public WithEvents txtLicence As DorvadexTextBox
  Public WithEvents cmdApplyLicence As System.Windows.Forms.Button
  Public WithEvents Label11 As System.Windows.Forms.Label
  Public WithEvents cmbSessions As System.Windows.Forms.ComboBox
  Public WithEvents lblLicenceText3 As System.Windows.Forms.Label
  Public WithEvents linkInfoWebsite As System.Windows.Forms.LinkLabel
  Public WithEvents linkInfoNumber As System.Windows.Forms.LinkLabel
  Public WithEvents lblLicenceText4 As System.Windows.Forms.Label
  Public WithEvents logoM2 As System.Windows.Forms.PictureBox
  Public WithEvents lblLicenceText1 As System.Windows.Forms.Label
  Public WithEvents lblLicenceText2 As System.Windows.Forms.Label
  Public WithEvents lblLicenceQuestion1 As System.Windows.Forms.Label
  Public WithEvents lblLicenceQuestion2 As System.Windows.Forms.Label
  Public WithEvents linkInfoEmail As System.Windows.Forms.LinkLabel
  Public WithEvents Label2 As System.Windows.Forms.Label
  Public WithEvents lblLicenceText5 As System.Windows.Forms.Label
End Class
