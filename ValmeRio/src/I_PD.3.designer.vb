Partial Class I_PD
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata mediante Progettazione Windows Form.  
    'Non modificare nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_PD))
        '
        'BPLRef_Nr
        '
        Me.BPLRef_Nr.Location = New System.Drawing.Point(515, 159)
        Me.BPLRef_Nr.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLRef_Nr.MaxLength = 50
        Me.BPLRef_Nr.Name = "BPLRef_Nr"
        Me.BPLRef_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLRef_Nr.Size = New System.Drawing.Size(204, 20)
        Me.BPLRef_Nr.TabIndex = 9
        Me.BPLRef_Nr.TabStop = False
        '
        'BPLIrpefLorda
        '
        Me.BPLIrpefLorda.AcceptsReturn = True
        Me.BPLIrpefLorda.BackColor = System.Drawing.SystemColors.Window
        Me.BPLIrpefLorda.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLIrpefLorda.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLIrpefLorda.Location = New System.Drawing.Point(581, 180)
        Me.BPLIrpefLorda.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLIrpefLorda.MaxLength = 0
        Me.BPLIrpefLorda.Name = "BPLIrpefLorda"
        Me.BPLIrpefLorda.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLIrpefLorda.Size = New System.Drawing.Size(107, 20)
        Me.BPLIrpefLorda.TabIndex = 13
        Me.BPLIrpefLorda.TabStop = False
        Me.BPLIrpefLorda.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLSaldo1
        '
        Me.BPLSaldo1.AcceptsReturn = True
        Me.BPLSaldo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BPLSaldo1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLSaldo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLSaldo1.Location = New System.Drawing.Point(792, 138)
        Me.BPLSaldo1.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLSaldo1.MaxLength = 0
        Me.BPLSaldo1.Name = "BPLSaldo1"
        Me.BPLSaldo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLSaldo1.Size = New System.Drawing.Size(103, 20)
        Me.BPLSaldo1.TabIndex = 52
        Me.BPLSaldo1.TabStop = False
        Me.BPLSaldo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLS_budget
        '
        Me.BPLS_budget.AcceptsReturn = True
        Me.BPLS_budget.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BPLS_budget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLS_budget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLS_budget.Location = New System.Drawing.Point(688, 138)
        Me.BPLS_budget.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLS_budget.MaxLength = 0
        Me.BPLS_budget.Name = "BPLS_budget"
        Me.BPLS_budget.ReadOnly = True
        Me.BPLS_budget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLS_budget.Size = New System.Drawing.Size(103, 20)
        Me.BPLS_budget.TabIndex = 51
        Me.BPLS_budget.TabStop = False
        Me.BPLS_budget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLCommand2
        '
        Me.BPLCommand2.BackColor = System.Drawing.SystemColors.Control
        Me.BPLCommand2.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLCommand2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPLCommand2.Image = CType(resources.GetObject("BPLCommand2.Image"), System.Drawing.Image)
        Me.BPLCommand2.Location = New System.Drawing.Point(790, 464)
        Me.BPLCommand2.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLCommand2.Name = "BPLCommand2"
        Me.BPLCommand2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLCommand2.Size = New System.Drawing.Size(103, 46)
        Me.BPLCommand2.TabIndex = 35
        Me.BPLCommand2.TabStop = False
        Me.BPLCommand2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BPLCommand2.UseVisualStyleBackColor = False
        '
        'BPLOneri0
        '
        Me.BPLOneri0.AcceptsReturn = True
        Me.BPLOneri0.BackColor = System.Drawing.SystemColors.Window
        Me.BPLOneri0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLOneri0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLOneri0.Location = New System.Drawing.Point(277, 239)
        Me.BPLOneri0.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLOneri0.MaxLength = 0
        Me.BPLOneri0.Name = "BPLOneri0"
        Me.BPLOneri0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLOneri0.Size = New System.Drawing.Size(107, 20)
        Me.BPLOneri0.TabIndex = 14
        Me.BPLOneri0.TabStop = False
        Me.BPLOneri0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLEmolumentoLordo
        '
        Me.BPLEmolumentoLordo.AcceptsReturn = True
        Me.BPLEmolumentoLordo.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BPLEmolumentoLordo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLEmolumentoLordo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLEmolumentoLordo.Location = New System.Drawing.Point(768, 299)
        Me.BPLEmolumentoLordo.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLEmolumentoLordo.MaxLength = 0
        Me.BPLEmolumentoLordo.Name = "BPLEmolumentoLordo"
        Me.BPLEmolumentoLordo.ReadOnly = True
        Me.BPLEmolumentoLordo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLEmolumentoLordo.Size = New System.Drawing.Size(128, 20)
        Me.BPLEmolumentoLordo.TabIndex = 50
        Me.BPLEmolumentoLordo.TabStop = False
        Me.BPLEmolumentoLordo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLOption12
        '
        Me.BPLOption12.BackColor = System.Drawing.Color.Bisque
        Me.BPLOption12.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLOption12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPLOption12.Location = New System.Drawing.Point(499, 123)
        Me.BPLOption12.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLOption12.Name = "BPLOption12"
        Me.BPLOption12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLOption12.Size = New System.Drawing.Size(23, 15)
        Me.BPLOption12.TabIndex = 48
        Me.BPLOption12.TabStop = True
        Me.BPLOption12.UseVisualStyleBackColor = False
        '
        'BPLOneri1
        '
        Me.BPLOneri1.AcceptsReturn = True
        Me.BPLOneri1.BackColor = System.Drawing.SystemColors.Window
        Me.BPLOneri1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLOneri1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLOneri1.Location = New System.Drawing.Point(684, 240)
        Me.BPLOneri1.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLOneri1.MaxLength = 0
        Me.BPLOneri1.Name = "BPLOneri1"
        Me.BPLOneri1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLOneri1.Size = New System.Drawing.Size(107, 20)
        Me.BPLOneri1.TabIndex = 16
        Me.BPLOneri1.TabStop = False
        Me.BPLOneri1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLDataReport
        '
        Me.BPLDataReport.AcceptsReturn = True
        Me.BPLDataReport.BackColor = System.Drawing.Color.White
        Me.BPLDataReport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLDataReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLDataReport.Location = New System.Drawing.Point(587, 56)
        Me.BPLDataReport.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLDataReport.MaxLength = 0
        Me.BPLDataReport.Name = "BPLDataReport"
        Me.BPLDataReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLDataReport.Size = New System.Drawing.Size(72, 20)
        Me.BPLDataReport.TabIndex = 3
        Me.BPLDataReport.TabStop = False
        '
        'BPLOneri2
        '
        Me.BPLOneri2.AcceptsReturn = True
        Me.BPLOneri2.BackColor = System.Drawing.SystemColors.Window
        Me.BPLOneri2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLOneri2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLOneri2.Location = New System.Drawing.Point(277, 259)
        Me.BPLOneri2.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLOneri2.MaxLength = 0
        Me.BPLOneri2.Name = "BPLOneri2"
        Me.BPLOneri2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLOneri2.Size = New System.Drawing.Size(107, 20)
        Me.BPLOneri2.TabIndex = 18
        Me.BPLOneri2.TabStop = False
        Me.BPLOneri2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLFrame2
        '
        Me.BPLFrame2.BackColor = System.Drawing.Color.Bisque
        Me.BPLFrame2.Controls.Add(Me.BPLLoan)
        Me.BPLFrame2.Controls.Add(Me.BPLEmolumentoNetto)
        Me.BPLFrame2.Controls.Add(Me.BPLAcconti)
        Me.BPLFrame2.Controls.Add(Me.BPLAdvance)
        Me.BPLFrame2.Controls.Add(Me.BPLN_Advance)
        Me.BPLFrame2.Controls.Add(Me.BPLCommand3)
        Me.BPLFrame2.Controls.Add(Me.BPLN_Pagamento)
        Me.BPLFrame2.Controls.Add(Me.BPLNumeroTransazione)
        Me.BPLFrame2.Controls.Add(Me.BPLDcBanca)
        Me.BPLFrame2.Controls.Add(Me.BPLLabel19)
        Me.BPLFrame2.Controls.Add(Me.BPLLabel34)
        Me.BPLFrame2.Controls.Add(Me.BPLLabel26)
        Me.BPLFrame2.Controls.Add(Me.BPLLabel5)
        Me.BPLFrame2.Controls.Add(Me.BPLLabel17)
        Me.BPLFrame2.Controls.Add(Me.BPLLabel18)
        Me.BPLFrame2.Controls.Add(Me.BPLLabel6)
        Me.BPLFrame2.Controls.Add(Me.BPLLabel35)
        Me.BPLFrame2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLFrame2.Location = New System.Drawing.Point(5, 327)
        Me.BPLFrame2.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLFrame2.Name = "BPLFrame2"
        Me.BPLFrame2.Padding = New System.Windows.Forms.Padding(0)
        Me.BPLFrame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLFrame2.Size = New System.Drawing.Size(892, 129)
        Me.BPLFrame2.TabIndex = 30
        Me.BPLFrame2.TabStop = False
        Me.BPLFrame2.Text = "Payment"
        '
        'BPLLoan
        '
        Me.BPLLoan.AcceptsReturn = True
        Me.BPLLoan.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BPLLoan.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLLoan.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLLoan.Location = New System.Drawing.Point(127, 79)
        Me.BPLLoan.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLLoan.MaxLength = 0
        Me.BPLLoan.Name = "BPLLoan"
        Me.BPLLoan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLoan.Size = New System.Drawing.Size(139, 20)
        Me.BPLLoan.TabIndex = 25
        Me.BPLLoan.TabStop = False
        Me.BPLLoan.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLEmolumentoNetto
        '
        Me.BPLEmolumentoNetto.AcceptsReturn = True
        Me.BPLEmolumentoNetto.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BPLEmolumentoNetto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLEmolumentoNetto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLEmolumentoNetto.Location = New System.Drawing.Point(127, 18)
        Me.BPLEmolumentoNetto.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLEmolumentoNetto.MaxLength = 0
        Me.BPLEmolumentoNetto.Name = "BPLEmolumentoNetto"
        Me.BPLEmolumentoNetto.ReadOnly = True
        Me.BPLEmolumentoNetto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLEmolumentoNetto.Size = New System.Drawing.Size(139, 20)
        Me.BPLEmolumentoNetto.TabIndex = 42
        Me.BPLEmolumentoNetto.TabStop = False
        Me.BPLEmolumentoNetto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLAcconti
        '
        Me.BPLAcconti.AcceptsReturn = True
        Me.BPLAcconti.BackColor = System.Drawing.SystemColors.Window
        Me.BPLAcconti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLAcconti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLAcconti.Location = New System.Drawing.Point(127, 99)
        Me.BPLAcconti.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLAcconti.MaxLength = 0
        Me.BPLAcconti.Name = "BPLAcconti"
        Me.BPLAcconti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLAcconti.Size = New System.Drawing.Size(139, 20)
        Me.BPLAcconti.TabIndex = 26
        Me.BPLAcconti.TabStop = False
        Me.BPLAcconti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLAdvance
        '
        Me.BPLAdvance.AcceptsReturn = True
        Me.BPLAdvance.BackColor = System.Drawing.SystemColors.Window
        Me.BPLAdvance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLAdvance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLAdvance.Location = New System.Drawing.Point(127, 59)
        Me.BPLAdvance.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLAdvance.MaxLength = 0
        Me.BPLAdvance.Name = "BPLAdvance"
        Me.BPLAdvance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLAdvance.Size = New System.Drawing.Size(139, 20)
        Me.BPLAdvance.TabIndex = 24
        Me.BPLAdvance.TabStop = False
        Me.BPLAdvance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLN_Advance
        '
        Me.BPLN_Advance.AcceptsReturn = True
        Me.BPLN_Advance.BackColor = System.Drawing.SystemColors.Info
        Me.BPLN_Advance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLN_Advance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLN_Advance.Location = New System.Drawing.Point(559, 59)
        Me.BPLN_Advance.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLN_Advance.MaxLength = 0
        Me.BPLN_Advance.Name = "BPLN_Advance"
        Me.BPLN_Advance.ReadOnly = True
        Me.BPLN_Advance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLN_Advance.Size = New System.Drawing.Size(107, 20)
        Me.BPLN_Advance.TabIndex = 40
        Me.BPLN_Advance.TabStop = False
        Me.BPLN_Advance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLCommand3
        '
        Me.BPLCommand3.BackColor = System.Drawing.SystemColors.Control
        Me.BPLCommand3.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLCommand3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPLCommand3.Image = CType(resources.GetObject("BPLCommand3.Image"), System.Drawing.Image)
        Me.BPLCommand3.Location = New System.Drawing.Point(785, 53)
        Me.BPLCommand3.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLCommand3.Name = "BPLCommand3"
        Me.BPLCommand3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLCommand3.Size = New System.Drawing.Size(103, 46)
        Me.BPLCommand3.TabIndex = 39
        Me.BPLCommand3.TabStop = False
        Me.BPLCommand3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BPLCommand3.UseVisualStyleBackColor = False
        '
        'BPLN_Pagamento
        '
        Me.BPLN_Pagamento.AcceptsReturn = True
        Me.BPLN_Pagamento.BackColor = System.Drawing.SystemColors.Info
        Me.BPLN_Pagamento.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLN_Pagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLN_Pagamento.Location = New System.Drawing.Point(559, 79)
        Me.BPLN_Pagamento.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLN_Pagamento.MaxLength = 0
        Me.BPLN_Pagamento.Name = "BPLN_Pagamento"
        Me.BPLN_Pagamento.ReadOnly = True
        Me.BPLN_Pagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLN_Pagamento.Size = New System.Drawing.Size(107, 20)
        Me.BPLN_Pagamento.TabIndex = 37
        Me.BPLN_Pagamento.TabStop = False
        Me.BPLN_Pagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLNumeroTransazione
        '
        Me.BPLNumeroTransazione.AcceptsReturn = True
        Me.BPLNumeroTransazione.BackColor = System.Drawing.SystemColors.Info
        Me.BPLNumeroTransazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLNumeroTransazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLNumeroTransazione.Location = New System.Drawing.Point(559, 99)
        Me.BPLNumeroTransazione.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLNumeroTransazione.MaxLength = 0
        Me.BPLNumeroTransazione.Name = "BPLNumeroTransazione"
        Me.BPLNumeroTransazione.ReadOnly = True
        Me.BPLNumeroTransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLNumeroTransazione.Size = New System.Drawing.Size(107, 20)
        Me.BPLNumeroTransazione.TabIndex = 34
        Me.BPLNumeroTransazione.TabStop = False
        Me.BPLNumeroTransazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLDcBanca
        '
        Me.BPLDcBanca.FormattingEnabled = True
        Me.BPLDcBanca.Location = New System.Drawing.Point(127, 38)
        Me.BPLDcBanca.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLDcBanca.Name = "BPLDcBanca"
        Me.BPLDcBanca.Size = New System.Drawing.Size(376, 21)
        Me.BPLDcBanca.TabIndex = 78
        '
        'BPLLabel19
        '
        Me.BPLLabel19.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel19.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel19.Location = New System.Drawing.Point(11, 102)
        Me.BPLLabel19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel19.Name = "BPLLabel19"
        Me.BPLLabel19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel19.Size = New System.Drawing.Size(119, 15)
        Me.BPLLabel19.TabIndex = 47
        Me.BPLLabel19.Text = "Payed Amount"
        Me.BPLLabel19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPLLabel34
        '
        Me.BPLLabel34.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel34.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel34.Location = New System.Drawing.Point(11, 21)
        Me.BPLLabel34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel34.Name = "BPLLabel34"
        Me.BPLLabel34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel34.Size = New System.Drawing.Size(108, 15)
        Me.BPLLabel34.TabIndex = 46
        Me.BPLLabel34.Text = "Debit"
        Me.BPLLabel34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPLLabel26
        '
        Me.BPLLabel26.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel26.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel26.Location = New System.Drawing.Point(11, 82)
        Me.BPLLabel26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel26.Name = "BPLLabel26"
        Me.BPLLabel26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel26.Size = New System.Drawing.Size(119, 15)
        Me.BPLLabel26.TabIndex = 45
        Me.BPLLabel26.Text = "Loan"
        Me.BPLLabel26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPLLabel5
        '
        Me.BPLLabel5.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel5.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel5.Location = New System.Drawing.Point(11, 41)
        Me.BPLLabel5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel5.Name = "BPLLabel5"
        Me.BPLLabel5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel5.Size = New System.Drawing.Size(96, 15)
        Me.BPLLabel5.TabIndex = 44
        Me.BPLLabel5.Text = "From"
        Me.BPLLabel5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPLLabel17
        '
        Me.BPLLabel17.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel17.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel17.Location = New System.Drawing.Point(11, 62)
        Me.BPLLabel17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel17.Name = "BPLLabel17"
        Me.BPLLabel17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel17.Size = New System.Drawing.Size(119, 15)
        Me.BPLLabel17.TabIndex = 43
        Me.BPLLabel17.Text = "Advance"
        Me.BPLLabel17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPLLabel18
        '
        Me.BPLLabel18.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel18.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel18.Location = New System.Drawing.Point(398, 62)
        Me.BPLLabel18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel18.Name = "BPLLabel18"
        Me.BPLLabel18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel18.Size = New System.Drawing.Size(161, 15)
        Me.BPLLabel18.TabIndex = 41
        Me.BPLLabel18.Text = "Advance Record Nr."
        Me.BPLLabel18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLLabel6
        '
        Me.BPLLabel6.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel6.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel6.Location = New System.Drawing.Point(398, 82)
        Me.BPLLabel6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel6.Name = "BPLLabel6"
        Me.BPLLabel6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel6.Size = New System.Drawing.Size(161, 15)
        Me.BPLLabel6.TabIndex = 38
        Me.BPLLabel6.Text = "Payment Record Nr."
        Me.BPLLabel6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLLabel35
        '
        Me.BPLLabel35.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel35.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel35.Location = New System.Drawing.Point(398, 102)
        Me.BPLLabel35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel35.Name = "BPLLabel35"
        Me.BPLLabel35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel35.Size = New System.Drawing.Size(161, 15)
        Me.BPLLabel35.TabIndex = 36
        Me.BPLLabel35.Text = "Debit Record Nr."
        Me.BPLLabel35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLDatabusta
        '
        Me.BPLDatabusta.AcceptsReturn = True
        Me.BPLDatabusta.BackColor = System.Drawing.Color.White
        Me.BPLDatabusta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLDatabusta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLDatabusta.Location = New System.Drawing.Point(363, 56)
        Me.BPLDatabusta.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLDatabusta.MaxLength = 0
        Me.BPLDatabusta.Name = "BPLDatabusta"
        Me.BPLDatabusta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLDatabusta.Size = New System.Drawing.Size(72, 20)
        Me.BPLDatabusta.TabIndex = 2
        Me.BPLDatabusta.TabStop = False
        '
        'BPLOneri3
        '
        Me.BPLOneri3.AcceptsReturn = True
        Me.BPLOneri3.BackColor = System.Drawing.SystemColors.Window
        Me.BPLOneri3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLOneri3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLOneri3.Location = New System.Drawing.Point(684, 260)
        Me.BPLOneri3.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLOneri3.MaxLength = 0
        Me.BPLOneri3.Name = "BPLOneri3"
        Me.BPLOneri3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLOneri3.Size = New System.Drawing.Size(107, 20)
        Me.BPLOneri3.TabIndex = 20
        Me.BPLOneri3.TabStop = False
        Me.BPLOneri3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLCombo1
        '
        Me.BPLCombo1.BackColor = System.Drawing.SystemColors.Window
        Me.BPLCombo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLCombo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLCombo1.Location = New System.Drawing.Point(128, 56)
        Me.BPLCombo1.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLCombo1.Name = "BPLCombo1"
        Me.BPLCombo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLCombo1.Size = New System.Drawing.Size(160, 21)
        Me.BPLCombo1.TabIndex = 1
        Me.BPLCombo1.TabStop = False
        '
        'BPLDcContatti
        '
        Me.BPLDcContatti.FormattingEnabled = True
        Me.BPLDcContatti.Location = New System.Drawing.Point(128, 35)
        Me.BPLDcContatti.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLDcContatti.Name = "BPLDcContatti"
        Me.BPLDcContatti.Size = New System.Drawing.Size(307, 21)
        Me.BPLDcContatti.TabIndex = 0
        '
        'BPLOneri4
        '
        Me.BPLOneri4.AcceptsReturn = True
        Me.BPLOneri4.BackColor = System.Drawing.SystemColors.Window
        Me.BPLOneri4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLOneri4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLOneri4.Location = New System.Drawing.Point(277, 279)
        Me.BPLOneri4.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLOneri4.MaxLength = 0
        Me.BPLOneri4.Name = "BPLOneri4"
        Me.BPLOneri4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLOneri4.Size = New System.Drawing.Size(107, 20)
        Me.BPLOneri4.TabIndex = 22
        Me.BPLOneri4.TabStop = False
        Me.BPLOneri4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLDCBItem
        '
        Me.BPLDCBItem.FormattingEnabled = True
        Me.BPLDCBItem.Location = New System.Drawing.Point(131, 138)
        Me.BPLDCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLDCBItem.Name = "BPLDCBItem"
        Me.BPLDCBItem.Size = New System.Drawing.Size(406, 21)
        Me.BPLDCBItem.TabIndex = 7
        '
        'BPLDcValuta
        '
        Me.BPLDcValuta.FormattingEnabled = True
        Me.BPLDcValuta.Location = New System.Drawing.Point(132, 180)
        Me.BPLDcValuta.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLDcValuta.Name = "BPLDcValuta"
        Me.BPLDcValuta.Size = New System.Drawing.Size(81, 21)
        Me.BPLDcValuta.TabIndex = 11
        '
        'BPLOneriOng0
        '
        Me.BPLOneriOng0.AcceptsReturn = True
        Me.BPLOneriOng0.BackColor = System.Drawing.SystemColors.Window
        Me.BPLOneriOng0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLOneriOng0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLOneriOng0.Location = New System.Drawing.Point(383, 239)
        Me.BPLOneriOng0.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLOneriOng0.MaxLength = 0
        Me.BPLOneriOng0.Name = "BPLOneriOng0"
        Me.BPLOneriOng0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLOneriOng0.Size = New System.Drawing.Size(107, 20)
        Me.BPLOneriOng0.TabIndex = 15
        Me.BPLOneriOng0.TabStop = False
        Me.BPLOneriOng0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLCampoDes
        '
        Me.BPLCampoDes.FormattingEnabled = True
        Me.BPLCampoDes.Location = New System.Drawing.Point(131, 159)
        Me.BPLCampoDes.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLCampoDes.Name = "BPLCampoDes"
        Me.BPLCampoDes.Size = New System.Drawing.Size(324, 21)
        Me.BPLCampoDes.TabIndex = 8
        '
        'BPLDCSede
        '
        Me.BPLDCSede.FormattingEnabled = True
        Me.BPLDCSede.Location = New System.Drawing.Point(128, 98)
        Me.BPLDCSede.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLDCSede.Name = "BPLDCSede"
        Me.BPLDCSede.Size = New System.Drawing.Size(153, 21)
        Me.BPLDCSede.TabIndex = 5
        '
        'BPLOneriOng1
        '
        Me.BPLOneriOng1.AcceptsReturn = True
        Me.BPLOneriOng1.BackColor = System.Drawing.SystemColors.Window
        Me.BPLOneriOng1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLOneriOng1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLOneriOng1.Location = New System.Drawing.Point(790, 240)
        Me.BPLOneriOng1.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLOneriOng1.MaxLength = 0
        Me.BPLOneriOng1.Name = "BPLOneriOng1"
        Me.BPLOneriOng1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLOneriOng1.Size = New System.Drawing.Size(107, 20)
        Me.BPLOneriOng1.TabIndex = 17
        Me.BPLOneriOng1.TabStop = False
        Me.BPLOneriOng1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLDCSedeAmm
        '
        Me.BPLDCSedeAmm.FormattingEnabled = True
        Me.BPLDCSedeAmm.Location = New System.Drawing.Point(421, 98)
        Me.BPLDCSedeAmm.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLDCSedeAmm.Name = "BPLDCSedeAmm"
        Me.BPLDCSedeAmm.Size = New System.Drawing.Size(153, 21)
        Me.BPLDCSedeAmm.TabIndex = 6
        '
        'BPLDCProgetto
        '
        Me.BPLDCProgetto.FormattingEnabled = True
        Me.BPLDCProgetto.Location = New System.Drawing.Point(128, 77)
        Me.BPLDCProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLDCProgetto.Name = "BPLDCProgetto"
        Me.BPLDCProgetto.Size = New System.Drawing.Size(321, 21)
        Me.BPLDCProgetto.TabIndex = 4
        '
        'BPLOneriOng2
        '
        Me.BPLOneriOng2.AcceptsReturn = True
        Me.BPLOneriOng2.BackColor = System.Drawing.SystemColors.Window
        Me.BPLOneriOng2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLOneriOng2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLOneriOng2.Location = New System.Drawing.Point(383, 259)
        Me.BPLOneriOng2.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLOneriOng2.MaxLength = 0
        Me.BPLOneriOng2.Name = "BPLOneriOng2"
        Me.BPLOneriOng2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLOneriOng2.Size = New System.Drawing.Size(107, 20)
        Me.BPLOneriOng2.TabIndex = 19
        Me.BPLOneriOng2.TabStop = False
        Me.BPLOneriOng2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLLabel21
        '
        Me.BPLLabel21.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel21.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel21.Location = New System.Drawing.Point(245, 123)
        Me.BPLLabel21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel21.Name = "BPLLabel21"
        Me.BPLLabel21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel21.Size = New System.Drawing.Size(153, 15)
        Me.BPLLabel21.TabIndex = 77
        Me.BPLLabel21.Text = "Only B.Items Project A---->Z"
        Me.BPLLabel21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLLabel20
        '
        Me.BPLLabel20.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel20.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel20.Location = New System.Drawing.Point(129, 123)
        Me.BPLLabel20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel20.Name = "BPLLabel20"
        Me.BPLLabel20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel20.Size = New System.Drawing.Size(101, 15)
        Me.BPLLabel20.TabIndex = 74
        Me.BPLLabel20.Text = "View: Digit B.Items"
        Me.BPLLabel20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLOneriOng3
        '
        Me.BPLOneriOng3.AcceptsReturn = True
        Me.BPLOneriOng3.BackColor = System.Drawing.SystemColors.Window
        Me.BPLOneriOng3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLOneriOng3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLOneriOng3.Location = New System.Drawing.Point(790, 260)
        Me.BPLOneriOng3.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLOneriOng3.MaxLength = 0
        Me.BPLOneriOng3.Name = "BPLOneriOng3"
        Me.BPLOneriOng3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLOneriOng3.Size = New System.Drawing.Size(107, 20)
        Me.BPLOneriOng3.TabIndex = 21
        Me.BPLOneriOng3.TabStop = False
        Me.BPLOneriOng3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLLabel9
        '
        Me.BPLLabel9.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel9.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel9.Location = New System.Drawing.Point(11, 141)
        Me.BPLLabel9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel9.Name = "BPLLabel9"
        Me.BPLLabel9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel9.Size = New System.Drawing.Size(109, 15)
        Me.BPLLabel9.TabIndex = 73
        Me.BPLLabel9.Text = "Budget Item"
        Me.BPLLabel9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPLLabel11
        '
        Me.BPLLabel11.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel11.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel11.Location = New System.Drawing.Point(221, 183)
        Me.BPLLabel11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel11.Name = "BPLLabel11"
        Me.BPLLabel11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel11.Size = New System.Drawing.Size(119, 15)
        Me.BPLLabel11.TabIndex = 72
        Me.BPLLabel11.Text = "Gross Amount"
        Me.BPLLabel11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLOneriOng4
        '
        Me.BPLOneriOng4.AcceptsReturn = True
        Me.BPLOneriOng4.BackColor = System.Drawing.SystemColors.Window
        Me.BPLOneriOng4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLOneriOng4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLOneriOng4.Location = New System.Drawing.Point(383, 279)
        Me.BPLOneriOng4.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLOneriOng4.MaxLength = 0
        Me.BPLOneriOng4.Name = "BPLOneriOng4"
        Me.BPLOneriOng4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLOneriOng4.Size = New System.Drawing.Size(107, 20)
        Me.BPLOneriOng4.TabIndex = 23
        Me.BPLOneriOng4.TabStop = False
        Me.BPLOneriOng4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLLabel12
        '
        Me.BPLLabel12.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel12.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel12.Location = New System.Drawing.Point(10, 162)
        Me.BPLLabel12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel12.Name = "BPLLabel12"
        Me.BPLLabel12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel12.Size = New System.Drawing.Size(109, 15)
        Me.BPLLabel12.TabIndex = 71
        Me.BPLLabel12.Text = "Description"
        Me.BPLLabel12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPLLabel13
        '
        Me.BPLLabel13.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel13.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel13.Location = New System.Drawing.Point(456, 162)
        Me.BPLLabel13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel13.Name = "BPLLabel13"
        Me.BPLLabel13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel13.Size = New System.Drawing.Size(59, 15)
        Me.BPLLabel13.TabIndex = 70
        Me.BPLLabel13.Text = "Ref nr"
        Me.BPLLabel13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLLabel38
        '
        Me.BPLLabel38.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel38.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel38.Location = New System.Drawing.Point(11, 80)
        Me.BPLLabel38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel38.Name = "BPLLabel38"
        Me.BPLLabel38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel38.Size = New System.Drawing.Size(109, 15)
        Me.BPLLabel38.TabIndex = 69
        Me.BPLLabel38.Text = "Project"
        Me.BPLLabel38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPLLabel14
        '
        Me.BPLLabel14.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel14.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel14.Location = New System.Drawing.Point(380, 224)
        Me.BPLLabel14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel14.Name = "BPLLabel14"
        Me.BPLLabel14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel14.Size = New System.Drawing.Size(108, 15)
        Me.BPLLabel14.TabIndex = 56
        Me.BPLLabel14.Text = "NGO"
        Me.BPLLabel14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BPLLabel2
        '
        Me.BPLLabel2.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel2.Location = New System.Drawing.Point(11, 183)
        Me.BPLLabel2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel2.Name = "BPLLabel2"
        Me.BPLLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel2.Size = New System.Drawing.Size(109, 15)
        Me.BPLLabel2.TabIndex = 68
        Me.BPLLabel2.Text = "Currency"
        Me.BPLLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPLLabel10
        '
        Me.BPLLabel10.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel10.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel10.Location = New System.Drawing.Point(274, 224)
        Me.BPLLabel10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel10.Name = "BPLLabel10"
        Me.BPLLabel10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel10.Size = New System.Drawing.Size(108, 15)
        Me.BPLLabel10.TabIndex = 57
        Me.BPLLabel10.Text = "Staff"
        Me.BPLLabel10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BPLLabel22
        '
        Me.BPLLabel22.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel22.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel22.Location = New System.Drawing.Point(11, 101)
        Me.BPLLabel22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel22.Name = "BPLLabel22"
        Me.BPLLabel22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel22.Size = New System.Drawing.Size(109, 15)
        Me.BPLLabel22.TabIndex = 67
        Me.BPLLabel22.Text = "Office Charged"
        Me.BPLLabel22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPLLabel7
        '
        Me.BPLLabel7.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel7.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel7.Location = New System.Drawing.Point(277, 203)
        Me.BPLLabel7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel7.Name = "BPLLabel7"
        Me.BPLLabel7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel7.Size = New System.Drawing.Size(225, 21)
        Me.BPLLabel7.TabIndex = 58
        Me.BPLLabel7.Text = "Charge to"
        Me.BPLLabel7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BPLLabel7.Visible = False
        '
        'BPLLabel24
        '
        Me.BPLLabel24.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel24.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel24.Location = New System.Drawing.Point(461, 183)
        Me.BPLLabel24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel24.Name = "BPLLabel24"
        Me.BPLLabel24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel24.Size = New System.Drawing.Size(119, 15)
        Me.BPLLabel24.TabIndex = 66
        Me.BPLLabel24.Text = "Local Charges"
        Me.BPLLabel24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLLabel16
        '
        Me.BPLLabel16.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel16.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel16.Location = New System.Drawing.Point(792, 123)
        Me.BPLLabel16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel16.Name = "BPLLabel16"
        Me.BPLLabel16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel16.Size = New System.Drawing.Size(103, 15)
        Me.BPLLabel16.TabIndex = 65
        Me.BPLLabel16.Text = "Balance until now"
        Me.BPLLabel16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLLabel8
        '
        Me.BPLLabel8.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel8.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel8.Location = New System.Drawing.Point(688, 123)
        Me.BPLLabel8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel8.Name = "BPLLabel8"
        Me.BPLLabel8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel8.Size = New System.Drawing.Size(103, 15)
        Me.BPLLabel8.TabIndex = 64
        Me.BPLLabel8.Text = "Budget"
        Me.BPLLabel8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLLabelOneri0
        '
        Me.BPLLabelOneri0.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabelOneri0.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabelOneri0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabelOneri0.Location = New System.Drawing.Point(88, 242)
        Me.BPLLabelOneri0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabelOneri0.Name = "BPLLabelOneri0"
        Me.BPLLabelOneri0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabelOneri0.Size = New System.Drawing.Size(184, 15)
        Me.BPLLabelOneri0.TabIndex = 63
        Me.BPLLabelOneri0.Text = "Local Charges"
        Me.BPLLabelOneri0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BPLLabelOneri0.Visible = False
        '
        'BPLLabelOneri1
        '
        Me.BPLLabelOneri1.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabelOneri1.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabelOneri1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabelOneri1.Location = New System.Drawing.Point(492, 243)
        Me.BPLLabelOneri1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabelOneri1.Name = "BPLLabelOneri1"
        Me.BPLLabelOneri1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabelOneri1.Size = New System.Drawing.Size(184, 15)
        Me.BPLLabelOneri1.TabIndex = 62
        Me.BPLLabelOneri1.Text = "Local Charges"
        Me.BPLLabelOneri1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BPLLabelOneri1.Visible = False
        '
        'BPLLabelOneri2
        '
        Me.BPLLabelOneri2.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabelOneri2.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabelOneri2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabelOneri2.Location = New System.Drawing.Point(88, 262)
        Me.BPLLabelOneri2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabelOneri2.Name = "BPLLabelOneri2"
        Me.BPLLabelOneri2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabelOneri2.Size = New System.Drawing.Size(184, 15)
        Me.BPLLabelOneri2.TabIndex = 61
        Me.BPLLabelOneri2.Text = "Local Charges"
        Me.BPLLabelOneri2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BPLLabelOneri2.Visible = False
        '
        'BPLLabelOneri3
        '
        Me.BPLLabelOneri3.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabelOneri3.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabelOneri3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabelOneri3.Location = New System.Drawing.Point(492, 263)
        Me.BPLLabelOneri3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabelOneri3.Name = "BPLLabelOneri3"
        Me.BPLLabelOneri3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabelOneri3.Size = New System.Drawing.Size(184, 15)
        Me.BPLLabelOneri3.TabIndex = 60
        Me.BPLLabelOneri3.Text = "Local Charges"
        Me.BPLLabelOneri3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BPLLabelOneri3.Visible = False
        '
        'BPLLabelOneri4
        '
        Me.BPLLabelOneri4.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabelOneri4.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabelOneri4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabelOneri4.Location = New System.Drawing.Point(85, 282)
        Me.BPLLabelOneri4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabelOneri4.Name = "BPLLabelOneri4"
        Me.BPLLabelOneri4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabelOneri4.Size = New System.Drawing.Size(184, 15)
        Me.BPLLabelOneri4.TabIndex = 59
        Me.BPLLabelOneri4.Text = "01234567890123456789012345678901234567890123456789"
        Me.BPLLabelOneri4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BPLLabelOneri4.Visible = False
        '
        'BPLLabel15
        '
        Me.BPLLabel15.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel15.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel15.Location = New System.Drawing.Point(284, 101)
        Me.BPLLabel15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel15.Name = "BPLLabel15"
        Me.BPLLabel15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel15.Size = New System.Drawing.Size(129, 15)
        Me.BPLLabel15.TabIndex = 55
        Me.BPLLabel15.Text = "Field charged"
        Me.BPLLabel15.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BPLLabel25
        '
        Me.BPLLabel25.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel25.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel25.Location = New System.Drawing.Point(646, 303)
        Me.BPLLabel25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel25.Name = "BPLLabel25"
        Me.BPLLabel25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel25.Size = New System.Drawing.Size(119, 15)
        Me.BPLLabel25.TabIndex = 53
        Me.BPLLabel25.Text = "Total expenses"
        Me.BPLLabel25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPLLabel23
        '
        Me.BPLLabel23.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel23.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel23.Location = New System.Drawing.Point(413, 123)
        Me.BPLLabel23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel23.Name = "BPLLabel23"
        Me.BPLLabel23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel23.Size = New System.Drawing.Size(86, 15)
        Me.BPLLabel23.TabIndex = 49
        Me.BPLLabel23.Text = "Clear filters"
        Me.BPLLabel23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLLabel37
        '
        Me.BPLLabel37.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel37.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel37.Location = New System.Drawing.Point(469, 59)
        Me.BPLLabel37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel37.Name = "BPLLabel37"
        Me.BPLLabel37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel37.Size = New System.Drawing.Size(97, 15)
        Me.BPLLabel37.TabIndex = 33
        Me.BPLLabel37.Text = "Report Date"
        Me.BPLLabel37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLLabel4
        '
        Me.BPLLabel4.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel4.Location = New System.Drawing.Point(284, 59)
        Me.BPLLabel4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel4.Name = "BPLLabel4"
        Me.BPLLabel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel4.Size = New System.Drawing.Size(71, 15)
        Me.BPLLabel4.TabIndex = 29
        Me.BPLLabel4.Text = "Date"
        Me.BPLLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLLabel3
        '
        Me.BPLLabel3.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel3.Location = New System.Drawing.Point(11, 59)
        Me.BPLLabel3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel3.Name = "BPLLabel3"
        Me.BPLLabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel3.Size = New System.Drawing.Size(109, 15)
        Me.BPLLabel3.TabIndex = 28
        Me.BPLLabel3.Text = "Debit or Credit"
        Me.BPLLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPLLabel1
        '
        Me.BPLLabel1.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel1.Location = New System.Drawing.Point(11, 38)
        Me.BPLLabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel1.Name = "BPLLabel1"
        Me.BPLLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel1.Size = New System.Drawing.Size(109, 15)
        Me.BPLLabel1.TabIndex = 27
        Me.BPLLabel1.Text = "Local Staff"
        Me.BPLLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabPage11
        '
        Me.TabPage11.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TabPage11.Controls.Add(Me.Panel2)
        Me.TabPage11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage11.Location = New System.Drawing.Point(4, 49)
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Size = New System.Drawing.Size(1410, 641)
        Me.TabPage11.TabIndex = 6
        Me.TabPage11.Text = "Inserting Withholded"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Panel2.Controls.Add(Me.RANrPr)
        Me.Panel2.Controls.Add(Me.RADataDoc)
        Me.Panel2.Controls.Add(Me.RALabel16)
        Me.Panel2.Controls.Add(Me.RANumeroFattura)
        Me.Panel2.Controls.Add(Me.RADataPercipienti)
        Me.Panel2.Controls.Add(Me.RAFrame1)
        Me.Panel2.Controls.Add(Me.RADataReport)
        Me.Panel2.Controls.Add(Me.RACombo1)
        Me.Panel2.Controls.Add(Me.RAFrame3)
        Me.Panel2.Controls.Add(Me.RADcContatti)
        Me.Panel2.Controls.Add(Me.RADcValute)
        Me.Panel2.Controls.Add(Me.RADcSedeAmm)
        Me.Panel2.Controls.Add(Me.RADcSede)
        Me.Panel2.Controls.Add(Me.RALabel11)
        Me.Panel2.Controls.Add(Me.RALabel8)
        Me.Panel2.Controls.Add(Me.RALabel3)
        Me.Panel2.Controls.Add(Me.RALabel4)
        Me.Panel2.Controls.Add(Me.RALabel36)
        Me.Panel2.Controls.Add(Me.RALabel37)
        Me.Panel2.Controls.Add(Me.RALabel5)
        Me.Panel2.Controls.Add(Me.RALabel38)
        Me.Panel2.Controls.Add(Me.RALabel1)
        Me.Panel2.Controls.Add(Me.RALabel6)
        Me.Panel2.Controls.Add(Me.RADcProgetto)
        Me.Panel2.Controls.Add(Me.RALabel7)
        Me.Panel2.Location = New System.Drawing.Point(128, 76)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel2.Size = New System.Drawing.Size(1154, 489)
        Me.Panel2.TabIndex = 89
        '
        'RANrPr
        '
        Me.RANrPr.AcceptsReturn = True
        Me.RANrPr.BackColor = System.Drawing.SystemColors.Window
        Me.RANrPr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RANrPr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RANrPr.Location = New System.Drawing.Point(979, 81)
        Me.RANrPr.Margin = New System.Windows.Forms.Padding(4)
        Me.RANrPr.MaxLength = 50
        Me.RANrPr.Name = "RANrPr"
        Me.RANrPr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RANrPr.Size = New System.Drawing.Size(128, 20)
        Me.RANrPr.TabIndex = 114
        '
        'RADataDoc
        '
        Me.RADataDoc.AcceptsReturn = True
        Me.RADataDoc.BackColor = System.Drawing.Color.White
        Me.RADataDoc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RADataDoc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RADataDoc.Location = New System.Drawing.Point(538, 60)
        Me.RADataDoc.Margin = New System.Windows.Forms.Padding(4)
        Me.RADataDoc.MaxLength = 0
        Me.RADataDoc.Name = "RADataDoc"
        Me.RADataDoc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RADataDoc.Size = New System.Drawing.Size(85, 20)
        Me.RADataDoc.TabIndex = 109
        Me.RADataDoc.TabStop = False
        '
        'RALabel16
        '
        Me.RALabel16.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel16.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel16.Location = New System.Drawing.Point(923, 84)
        Me.RALabel16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel16.Name = "RALabel16"
        Me.RALabel16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel16.Size = New System.Drawing.Size(48, 15)
        Me.RALabel16.TabIndex = 128
        Me.RALabel16.Text = "Pr.Nt."
        Me.RALabel16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RANumeroFattura
        '
        Me.RANumeroFattura.AcceptsReturn = True
        Me.RANumeroFattura.BackColor = System.Drawing.Color.White
        Me.RANumeroFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RANumeroFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RANumeroFattura.Location = New System.Drawing.Point(710, 60)
        Me.RANumeroFattura.Margin = New System.Windows.Forms.Padding(4)
        Me.RANumeroFattura.MaxLength = 15
        Me.RANumeroFattura.Name = "RANumeroFattura"
        Me.RANumeroFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RANumeroFattura.Size = New System.Drawing.Size(171, 20)
        Me.RANumeroFattura.TabIndex = 110
        Me.RANumeroFattura.TabStop = False
        '
        'RADataPercipienti
        '
        Me.RADataPercipienti.AcceptsReturn = True
        Me.RADataPercipienti.BackColor = System.Drawing.Color.White
        Me.RADataPercipienti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RADataPercipienti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RADataPercipienti.Location = New System.Drawing.Point(153, 60)
        Me.RADataPercipienti.Margin = New System.Windows.Forms.Padding(4)
        Me.RADataPercipienti.MaxLength = 0
        Me.RADataPercipienti.Name = "RADataPercipienti"
        Me.RADataPercipienti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RADataPercipienti.Size = New System.Drawing.Size(85, 20)
        Me.RADataPercipienti.TabIndex = 107
        Me.RADataPercipienti.TabStop = False
        '
        'RAFrame1
        '
        Me.RAFrame1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RAFrame1.Controls.Add(Me.Label38)
        Me.RAFrame1.Controls.Add(Me.RADescription)
        Me.RAFrame1.Controls.Add(Me.RAOption10)
        Me.RAFrame1.Controls.Add(Me.RAEmLordo)
        Me.RAFrame1.Controls.Add(Me.RAOption11)
        Me.RAFrame1.Controls.Add(Me.RANettPercip)
        Me.RAFrame1.Controls.Add(Me.RAOption12)
        Me.RAFrame1.Controls.Add(Me.RALabel28)
        Me.RAFrame1.Controls.Add(Me.RACheck1)
        Me.RAFrame1.Controls.Add(Me.RAAlIrpef)
        Me.RAFrame1.Controls.Add(Me.RAImporto)
        Me.RAFrame1.Controls.Add(Me.RARef_Nr)
        Me.RAFrame1.Controls.Add(Me.RACommand3)
        Me.RAFrame1.Controls.Add(Me.RADataGrid1)
        Me.RAFrame1.Controls.Add(Me.RADcBItem)
        Me.RAFrame1.Controls.Add(Me.RALabel26)
        Me.RAFrame1.Controls.Add(Me.RALabel24)
        Me.RAFrame1.Controls.Add(Me.RALabel15)
        Me.RAFrame1.Controls.Add(Me.RALabel25)
        Me.RAFrame1.Controls.Add(Me.RALabel31)
        Me.RAFrame1.Controls.Add(Me.RALabel14)
        Me.RAFrame1.Controls.Add(Me.RALabel10)
        Me.RAFrame1.Controls.Add(Me.RALabel9)
        Me.RAFrame1.Controls.Add(Me.RALabel12)
        Me.RAFrame1.Controls.Add(Me.RALabel13)
        Me.RAFrame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RAFrame1.Location = New System.Drawing.Point(10, 109)
        Me.RAFrame1.Margin = New System.Windows.Forms.Padding(4)
        Me.RAFrame1.Name = "RAFrame1"
        Me.RAFrame1.Padding = New System.Windows.Forms.Padding(0)
        Me.RAFrame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RAFrame1.Size = New System.Drawing.Size(1138, 285)
        Me.RAFrame1.TabIndex = 117
        Me.RAFrame1.TabStop = False
        Me.RAFrame1.Visible = False
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(6, 14)
        Me.Label38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(69, 15)
        Me.Label38.TabIndex = 105
        Me.Label38.Text = "F9 = End"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RADescription
        '
        Me.RADescription.AcceptsReturn = True
    End Sub
End Class
