' Lets the user enter an employee payslip: gross pay, INPS and INAIL contributions, and up to
' eight IRPEF lines, each made of an account chosen in a combo plus an amount. The IRPEF lines are
' staged in a per-workstation table named BustePagaIrpef followed by NomePc. CaricaIrpefTemp
' rebuilds that table with eight zeroed rows, SalvataggioIrpefTemp writes slot i into row i+1 as a
' debit or a credit, and MemorizzaIrpef copies the rows that have an account into bustepagairpef
' under the payslip id memorizzaId. CaricaIrpefTemp must therefore run before any save, because
' saves find rows by the identity values 1 to 8 that the rebuild creates. Calcola_irpef totals the
' amount boxes into IrpefNetta, the AlInps key handler derives TotaleInps, and Controlla_data
' reports the date checks through Errore_Dati. Amounts travel as text with a comma decimal
' separator, as in "0,00", and are converted with CDbl.
Partial Friend Class Gestionebustepagadipendentiinserimento_14
    Inherits System.Windows.Forms.Form
    Public WithEvents NrPr As System.Windows.Forms.TextBox
    Public WithEvents Label30 As System.Windows.Forms.Label
    Private WithEvents ShowAllLabel As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents TotaleInps As System.Windows.Forms.TextBox
    Public WithEvents Emolumentolordo As System.Windows.Forms.TextBox
    Public WithEvents QuotaInail As System.Windows.Forms.TextBox
    Public WithEvents InailDatore As System.Windows.Forms.TextBox
    Public WithEvents InpsDatore As System.Windows.Forms.TextBox
    Public WithEvents QuotaInps As System.Windows.Forms.TextBox
    Public WithEvents InpsDipendente As System.Windows.Forms.TextBox
    Public WithEvents ImponibileInps As System.Windows.Forms.TextBox
    Public WithEvents AlInps As System.Windows.Forms.TextBox
    Public WithEvents AlInail As System.Windows.Forms.TextBox
    ''' <summary>
    ''' ImpIrpef0 to ImpIrpef7 hold the eight IRPEF amounts. Slot n pairs with combo DCIrpefn and
    ''' account id ArrContoIrpefn, and is staged in temp-table row n+1.
    ''' </summary>
    Public WithEvents ImpIrpef7 As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef6 As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef5 As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef4 As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef3 As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef0 As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef1 As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef2 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Payslip date as text. Controlla_data converts it with CDate and treats an empty box as a
    ''' data error.
    ''' </summary>
    Public WithEvents Databusta As System.Windows.Forms.TextBox
    Public WithEvents DCIrpef7 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Adds employer INPS and employer INAIL to the gross pay in a local Decimal, for example
    ''' 1000,00 + 300,00 + 20,00 gives 1320,00. Nothing is done when iii, C_Contatto or the gross
    ''' pay box is empty. Under On Error Resume Next, a box that fails to convert makes its
    ''' assignment be skipped, so the running value keeps its previous amount.
    ''' </summary>
    Private Sub Aggiorna_Impegni()

        On Error Resume Next

        Dim Emolumentolordo_v As Decimal

        If IsNothing.IsNt(iii) Then Exit Sub
        If IsNothing.IsNt(C_Contatto) Then Exit Sub

        If IsNothing.IsNt(Emolumentolordo.Text) Then
            Exit Sub
        Else
            Emolumentolordo_v = Emolumentolordo.Text
        End If

        ' Employer shares are optional: a blank box adds nothing to the sum.
        If Not IsNothing.IsNt(InpsDatore.Text) Then
            Emolumentolordo_v = Emolumentolordo_v + (CDbl(InpsDatore.Text) + 0)
        End If

        If Not IsNothing.IsNt(InailDatore.Text) Then
            Emolumentolordo_v = Emolumentolordo_v + (CDbl(InailDatore.Text) + 0)
        End If

    End Sub


    ''' <summary>
    ''' Resets the IRPEF section to its empty state. Every account id becomes 0, every combo text
    ''' becomes what CaricaValore returns from conti for id 0, every amount becomes 0,00, and the
    ''' workstation's temp table is rebuilt. Errors are ignored throughout, so a drop that fails
    ''' because the table does not exist yet does not stop the rebuild.
    ''' </summary>
    Private Sub CaricaIrpefTemp()
        On Error Resume Next
        ArrContoIrpef0 = 0
        ArrContoIrpef1 = 0
        ArrContoIrpef2 = 0
        ArrContoIrpef3 = 0
        ArrContoIrpef4 = 0
        ArrContoIrpef5 = 0
        ArrContoIrpef6 = 0
        ArrContoIrpef7 = 0
        DCIrpef0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef0)
        DCIrpef1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef1)
        DCIrpef2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef2)
        DCIrpef3.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef3)
        DCIrpef4.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef4)
        DCIrpef5.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef5)
        DCIrpef6.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef6)
        DCIrpef7.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef7)
        IrpefNetta.Text = "0,00"
        ImpIrpef7.Text = "0,00"
        ImpIrpef6.Text = "0,00"
        ImpIrpef5.Text = "0,00"
        ImpIrpef4.Text = "0,00"
        ImpIrpef3.Text = "0,00"
        ImpIrpef2.Text = "0,00"
        ImpIrpef1.Text = "0,00"
        ImpIrpef0.Text = "0,00"
        On Error Resume Next

        ' Dropping and recreating the table, rather than deleting its rows, restarts the IDENTITY
        ' column at 1, and the fixed row numbers used by SalvataggioIrpefTemp depend on that.
        sql = "drop TABLE BustePagaIrpef" & NomePc

        EseguiSqlComm(sql)

        sql = "CREATE TABLE BustePagaIrpef" & NomePc
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " IdAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & " idbusta int NULL ,"
        sql = sql & vbCrLf & " idConto int not NULL default 0,"
        sql = sql & vbCrLf & " ImportoDare decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " ImportoAvere decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " Comodoautonumbersede int  NULL,"
        sql = sql & vbCrLf & " idsedelocale int  NULL "
        sql = sql & vbCrLf & " ) "
        EseguiSqlComm(sql)

        ' Inserts exactly eight zeroed rows, which receive IdAutonumber 1 to 8 and so map to slots
        ' 0 to 7. Open arguments 1, 2 are the ADO keyset cursor with pessimistic locking, which
        ' allows AddNew and Update.
        i = -1
        With rrcd1
            .Open("select * from BustePagaIrpef" & NomePc, cn, 1, 2)
            For i = 0 To 7
                .AddNew()
                .Fields("IdBusta").Value = 0
                .Fields("idconto").Value = 0
                .Fields("ImportoDare").Value = 0
                .Fields("ImportoAvere").Value = 0
                .Fields("ComodoAutoNumberSede").Value = 0
                .Fields("idsedelocale").Value = 0
                .Update()
            Next i
            .Close()
        End With

    End Sub

    ''' <summary>
    ''' Copies the staged IRPEF rows that have an account (idconto &gt; 0) into bustepagairpef,
    ''' stamping each with memorizzaId, which must already hold the saved payslip's id. Slots left
    ''' on account 0 are skipped, so a payslip with no accounts chosen adds no rows. Only idconto
    ''' and the two amounts are carried over; no error handler is set, so failures reach the caller.
    ''' </summary>
    Private Sub MemorizzaIrpef()

        rrcd0.Open("select * from BustePagaIrpef" & NomePc & " where  idconto >0", cn, 1, 2)

        ' This recordset is opened only to append through AddNew; every row written comes from
        ' rrcd0, not from this query.
        sql = "Select * from bustepagairpef where idautonumber=0 order by idautonumber"
        With rrcd1
            .Open(sql, cn, 1, 2)
            Do Until rrcd0.EOF
                .AddNew()
                .Fields("IdBusta").Value = memorizzaId
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                .Fields("ImportoAvere").Value = rrcd0.Fields("ImportoAvere").Value
                .Fields("ImportoDare").Value = rrcd0.Fields("ImportoDare").Value
                .Update()
                rrcd0.MoveNext()
            Loop
            .Close()
        End With
        rrcd0.Close()


    End Sub

    ''' <summary>
    ''' Writes slot i (0 to 7) into row i+1 of the temp table, taking the account from ArrContoIrpef
    ''' i and the amount from ImpIrpef i. The sign picks the column: 80,00 is stored as ImportoAvere
    ''' 80 with ImportoDare 0, while -150,00 becomes ImportoDare 150 with ImportoAvere 0, and zero
    ''' leaves both at 0. If row i+1 is missing, a new row is added; its IdAutonumber comes from the
    ''' IDENTITY column rather than from i+1.
    ''' </summary>
    Private Sub SalvataggioIrpefTemp(ByRef i As Short)
        On Error Resume Next

        ' A slot whose amount box holds text that is not a number is not saved; the row keeps
        ' its previous values and the box gets the focus.
        Dim BoxImporto As System.Windows.Forms.TextBox = CType(Choose(i + 1, ImpIrpef0, ImpIrpef1, ImpIrpef2, ImpIrpef3, ImpIrpef4, ImpIrpef5, ImpIrpef6, ImpIrpef7), System.Windows.Forms.TextBox)
        ' Choose is 1-based, so i + 1 picks ImpIrpef i. An i outside 0 to 7 yields Nothing, and
        ' this check is then skipped.
        If BoxImporto IsNot Nothing AndAlso Not IsNothing.IsNt(BoxImporto.Text) AndAlso Not IsNumeric(BoxImporto.Text) Then
            BoxImporto.Focus()
            Exit Sub
        End If

        sql = "select * from BustePagaIrpef" & NomePc & " where idautonumber = " & i + 1

        With rrcd1

            .Open(sql, cn, 1, 2)
            If .EOF Then .AddNew()

            ' Both amounts are cleared first, so when no Case arm matches, as for an i outside 0
            ' to 7, the row is saved with zero amounts.
            .Fields("ImportoAvere").Value = 0
            .Fields("ImportoDare").Value = 0

            Select Case i
                Case 0
                    .Fields("idconto").Value = ArrContoIrpef0
                    ' Case Is > 0 sends only strictly positive amounts to the credit side. Zero
                    ' and negatives go to the debit side, negated.
                    Select Case CDbl(ImpIrpef0.Text) + 0
                        Case Is > 0
                            .Fields("ImportoDare").Value = 0
                            .Fields("ImportoAvere").Value = ImpIrpef0.Text
                        Case Else
                            .Fields("ImportoDare").Value = CDbl(ImpIrpef0.Text) * -1
                            .Fields("ImportoAvere").Value = 0
                    End Select

                Case 1
                    .Fields("idconto").Value = ArrContoIrpef1
                    Select Case CDbl(ImpIrpef1.Text) + 0
                        Case Is > 0
                            .Fields("ImportoDare").Value = 0
                            .Fields("ImportoAvere").Value = ImpIrpef1.Text
                        Case Else
                            .Fields("ImportoDare").Value = CDbl(ImpIrpef1.Text) * -1
                            .Fields("ImportoAvere").Value = 0
                    End Select

                Case 2
                    .Fields("idconto").Value = ArrContoIrpef2
                    Select Case CDbl(ImpIrpef2.Text) + 0
                        Case Is > 0
                            .Fields("ImportoDare").Value = 0
                            .Fields("ImportoAvere").Value = ImpIrpef2.Text
                        Case Else
                            .Fields("ImportoDare").Value = CDbl(ImpIrpef2.Text) * -1
                            .Fields("ImportoAvere").Value = 0
                    End Select

                Case 3
                    .Fields("idconto").Value = ArrContoIrpef3
                    Select Case CDbl(ImpIrpef3.Text) + 0
                        Case Is > 0
                            .Fields("ImportoDare").Value = 0
                            .Fields("ImportoAvere").Value = ImpIrpef3.Text
                        Case Else
                            .Fields("ImportoDare").Value = CDbl(ImpIrpef3.Text) * -1
                            .Fields("ImportoAvere").Value = 0
                    End Select

                Case 4
                    .Fields("idconto").Value = ArrContoIrpef4
                    Select Case CDbl(ImpIrpef4.Text) + 0
                        Case Is > 0
                            .Fields("ImportoDare").Value = 0
                            .Fields("ImportoAvere").Value = ImpIrpef4.Text
                        Case Else
                            .Fields("ImportoDare").Value = CDbl(ImpIrpef4.Text) * -1
                            .Fields("ImportoAvere").Value = 0
                    End Select

                Case 5
                    .Fields("idconto").Value = ArrContoIrpef5
                    Select Case CDbl(ImpIrpef5.Text) + 0
                        Case Is > 0
                            .Fields("ImportoDare").Value = 0
                            .Fields("ImportoAvere").Value = ImpIrpef5.Text
                        Case Else
                            .Fields("ImportoDare").Value = CDbl(ImpIrpef5.Text) * -1
                            .Fields("ImportoAvere").Value = 0
                    End Select

                Case 6
                    .Fields("idconto").Value = ArrContoIrpef6
                    Select Case CDbl(ImpIrpef6.Text) + 0
                        Case Is > 0
                            .Fields("ImportoDare").Value = 0
                            .Fields("ImportoAvere").Value = ImpIrpef6.Text
                        Case Else
                            .Fields("ImportoDare").Value = CDbl(ImpIrpef6.Text) * -1
                            .Fields("ImportoAvere").Value = 0
                    End Select

                Case 7
                    .Fields("idconto").Value = ArrContoIrpef7
                    Select Case CDbl(ImpIrpef7.Text) + 0
                        Case Is > 0
                            .Fields("ImportoDare").Value = 0
                            .Fields("ImportoAvere").Value = ImpIrpef7.Text
                        Case Else
                            .Fields("ImportoDare").Value = CDbl(ImpIrpef7.Text) * -1
                            .Fields("ImportoAvere").Value = 0
                    End Select
            End Select

            .Update()
            .Close()
        End With

    End Sub

    ''' <summary>
    ''' Reads four account references for the current contact C_Contatto from LeggiTabellaBustePaga
    ''' into C_Inps, C_Inail, C_InpsE and C_InailE. With no contact selected, the four values are
    ''' left as they were.
    ''' </summary>
    Private Sub CaricaContiRif()
        If IsNothing.IsNt(C_Contatto) Then Exit Sub

        C_Inps = LeggiTabellaBustePaga.FF_InpsP(C_Contatto)

        C_Inail = LeggiTabellaBustePaga.FF_InailP(C_Contatto)

        C_InpsE = LeggiTabellaBustePaga.FF_InpsE(C_Contatto)

        C_InailE = LeggiTabellaBustePaga.FF_InailE(C_Contatto)

    End Sub
    ''' <summary>
    ''' Entry point for loading the payslip's reference accounts; it only delegates to
    ''' CaricaContiRif.
    ''' </summary>
    Private Sub CaricaContiBuste()


        CaricaContiRif()

    End Sub
    ''' <summary>
    ''' Validates the payslip date and leaves the result in Errore_Dati, where True means a date
    ''' failed. An empty date counts as an error, because the flag is raised before the early
    ''' return. Three checks run in order, each only if the previous one passed: ControllaDate on
    ''' the payslip date alone, ControllaDate on the payslip date with DataReport, then
    ''' DataValiditaProgetto. Text that CDate cannot parse raises an exception, since no error
    ''' handler is active.
    ''' </summary>
    Private Sub Controlla_data()
        Errore_Dati = True
        If IsNothing.IsNt(Databusta.Text) Then Return
        ' controllo data intestazione busta
        Errore_Dati = False
        If Not ControllaDate(CDate(Databusta.Text), CDate(Databusta.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
            MsgBox(S_WrongDate,
               CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical,
               MsgBoxStyle))
            ' Focus goes to the box whose date failed, so the user lands on the value to correct.
            Databusta.Focus()
            Errore_Dati = True
        Else
            ' controllo data mese di contabilizzazione
            If Not ControllaDate(CDate(Databusta.Text), CDate(DataReport.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
                MsgBox(S_WrongDate,
                   CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical,
                   MsgBoxStyle))
                DataReport.Focus()
                Errore_Dati = True
            Else
                ' controllo progetto a rendiconto
                If Not DataValiditaProgetto(CDate(Databusta.Text), C_ProgettoRendiconto) Then
                    ' This last check only warns: Errore_Dati stays False after the message.
                    MsgBox(S_NonElDate,
                       CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical,
                       MsgBoxStyle))

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selecting all the text on entry lets a typed value replace the old one instead of being
    ''' inserted into it.
    ''' </summary>
    Private Sub Acconti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Acconti.Enter
        With Acconti
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Sums the eight IRPEF amounts into IrpefNetta with their signs, so positive and negative
    ''' lines offset: 100,00 and -30,50 give 69,50. Blank boxes are first set to 0,00 so CDbl never
    ''' sees empty text. Other non-numeric text raises an exception, since there is no error
    ''' handler. The total starts from zero on each call.
    ''' </summary>
    Private Sub Calcola_irpef()
        IrpefNetta.Text = "0,00"
        If IsNothing.IsNt(ImpIrpef7.Text) Then ImpIrpef7.Text = "0,00"
        If IsNothing.IsNt(ImpIrpef6.Text) Then ImpIrpef6.Text = "0,00"
        If IsNothing.IsNt(ImpIrpef5.Text) Then ImpIrpef5.Text = "0,00"
        If IsNothing.IsNt(ImpIrpef4.Text) Then ImpIrpef4.Text = "0,00"
        If IsNothing.IsNt(ImpIrpef3.Text) Then ImpIrpef3.Text = "0,00"
        If IsNothing.IsNt(ImpIrpef2.Text) Then ImpIrpef2.Text = "0,00"
        If IsNothing.IsNt(ImpIrpef1.Text) Then ImpIrpef1.Text = "0,00"
        If IsNothing.IsNt(ImpIrpef0.Text) Then ImpIrpef0.Text = "0,00"

        ' Each step is formatted to two decimals and parsed again by the next step, so the running
        ' total relies on CDbl accepting FormatNumber's output in the current culture.
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0 + (CDbl(ImpIrpef0.Text) + 0),
                                       2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0 + (CDbl(ImpIrpef1.Text) + 0),
                      2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0 + (CDbl(ImpIrpef2.Text) + 0),
                      2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0 + (CDbl(ImpIrpef3.Text) + 0),
                      2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0 + (CDbl(ImpIrpef4.Text) + 0),
                      2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0 + (CDbl(ImpIrpef5.Text) + 0),
                      2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0 + (CDbl(ImpIrpef6.Text) + 0),
                      2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0 + (CDbl(ImpIrpef7.Text) + 0),
                  2)
    End Sub
    ''' <summary>
    ''' Same select-all on entry as Acconti.
    ''' </summary>
    Private Sub AlInps_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AlInps.Enter
        With AlInps
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Handles Tab and Enter in the INPS rate box. Both keys default a blank INAIL share and a
    ''' blank INPS rate to 1. Tab keeps the focus on the rate; Enter also recomputes TotaleInps and
    ''' moves on to QuotaInps.
    ''' </summary>
    Private Sub AlInps_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AlInps.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 9 Then
            ' Tab is marked handled and the focus is put back on AlInps, so the rate box keeps the
            ' focus.
            eventArgs.Handled = True

            If IsNothing.IsNt(QuotaInail.Text) Then

                QuotaInail.Text = 1
            End If
            If IsNothing.IsNt(AlInps.Text) Then

                AlInps.Text = 1
            End If
            AlInps.Focus()

            KeyAscii = 0

        End If
        If KeyAscii = 13 Then
            eventArgs.Handled = True

            If IsNothing.IsNt(QuotaInail.Text) Then

                QuotaInail.Text = 1
            End If
            If IsNothing.IsNt(AlInps.Text) Then

                AlInps.Text = 1
            End If

            ' The rate is passed through ControllaVirgola in ImportoConVirgola, and that value,
            ' formatted to two decimals, is written back to AlInps before the product is taken.
            ImportoConVirgola = AlInps.Text
            ControllaVirgola(ImportoConVirgola)
            ' Blank total, taxable base or employee share default to 0,00, so an empty base yields
            ' 0 instead of a CDbl exception.
            If IsNothing.IsNt(TotaleInps.Text) Then

                TotaleInps.Text = "0,00"
            End If
            If IsNothing.IsNt(ImponibileInps.Text) Then

                ImponibileInps.Text = "0,00"
            End If
            If IsNothing.IsNt(InpsDipendente.Text) Then

                InpsDipendente.Text = "0,00"
            End If

            AlInps.Text = FormatNumber(ImportoConVirgola, 2)
            ' TotaleInps is the taxable base times the rate divided by 100, rounded to two
            ' decimals: a base of 2000,00 at 9,19 gives 183,80.
            TotaleInps.Text = FormatNumber(Math.Round((CDbl(ImponibileInps.Text) + 0) * (CDbl(AlInps.Text) + 0) / 100, 2),
                                           2)
            QuotaInps.Focus()

        End If

    End Sub
    ''' <summary>
    ''' Same select-all on entry as Acconti.
    ''' </summary>
    Private Sub AlInail_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AlInail.Enter
        With AlInail
            .Select(0, Len(.Text))
        End With

    End Sub


End Class
