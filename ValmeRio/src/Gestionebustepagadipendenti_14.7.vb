' Edits a pay slip (busta paga) on a Windows form: it stores one detail row per amount in the
' table named by Tabella_Buste, keeps the INPS/INAIL employee and employer shares consistent,
' recomputes net pay, and validates the header before registering. The detail path is
' Salvataggio_dettaglio, then St_TotaleEmolumento re-reading the gross as the sum of the saved
' rows, then Totale_busta deriving the net figures from the text boxes. The methods share the
' form-level recordsets rrcd1/rrcd10, the sql string, the connection cn and the ids Id_Busta and
' Id_busta_dettaglio. Id_Busta must be set before detail rows can be saved or summed.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class Gestionebustepagadipendenti_14
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Writes the amount typed in Eurodepositi as a detail row of slip Id_Busta. It updates the row
    ''' Id_busta_dettaglio when that is set and inserts a new row when it is empty, then refreshes
    ''' the detail view and the gross total.
    ''' </summary>
    Private Sub Salvataggio_dettaglio()


        On Error GoTo errore
        ' An empty amount saves nothing and leaves the recordset closed.
        If IsNt(Eurodepositi.Text) Then Exit Sub
        ' With a detail id, only that row is opened under a pessimistic lock. MoveFirst raises
        ' when the id no longer exists, which jumps to errore.
        If Not IsNt(Id_busta_dettaglio) Then
                sql = "Select * from " & Tabella_Buste & " where id=" & Id_busta_dettaglio
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1.MoveFirst()

            Else
                sql = "Select * from " & Tabella_Buste
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1.AddNew()
        End If
        ' This check runs after the recordset is open, so the errore path must cancel the pending
        ' AddNew or edit and close it.
        If IsNt(Id_Busta) Then
            MsgBox(S_WrongExp())
            GoTo errore
        End If

            rrcd1!IdBusta = Id_Busta
            rrcd1!idconto = Cd_conto
            rrcd1!idprogetto = C_ProgettoRendiconto
            ' The row always carries 100% and zero for every other amount column; only
            ' eurodepositi holds the typed value.
            rrcd1!percentualeprogetto = 100
            rrcd1!importodepositi = 0
            rrcd1!importoprelievi = 0
            rrcd1!eurodepositi = Eurodepositi.Text
            rrcd1!europrelievi = 0
            rrcd1!idprogettoadmin = C_Donor
            rrcd1!Description = Cd_descrizione
            ' Ref_Nr is cut to its first 50 characters, so longer input is silently truncated.
            rrcd1!Ref_Nr = VB.Mid(Ref_Nr.Text, 1, 50)
            rrcd1!DataReport = DataReport.Text
            rrcd1!idconto1 = C_spese

            Cn_rcd1Update(rrcd1)
            rrcd1.Close()

            ' Once the row is stored, refresh errors are ignored. Zeroing the detail id makes the
            ' next save insert rather than overwrite this row.
            On Error Resume Next
            Id_busta_dettaglio = 0
            Ridimensiona_dettaglio()
            St_TotaleEmolumento()
        Exit Sub
errore:

        ' Errore tells the caller the save failed; the recordset is closed here so the next Open
        ' on rrcd1 does not fail on an already open object.
        Errore = True
        If rrcd1.State = ObjectStateEnum.adStateOpen Then
            rrcd1.CancelUpdate()
            rrcd1.Close()
        End If

    End Sub
    ''' <summary>
    ''' Clears the detail inputs. The zero id means the next Salvataggio_dettaglio adds a new row,
    ''' and the description restarts from the "Emol. " prefix.
    ''' </summary>
    Private Sub Azzera_dettaglio()
        Id_busta_dettaglio = 0
        Cd_conto = 0
        Cd_descrizione = "Emol. "
        C_Donor = 0
        Eurodepositi.Text = ""
        Ref_Nr.Text = ""
        DCBItem.Text = "Seleziona"
        DescrBusta.Text = ""

    End Sub
    ''' <summary>
    ''' Resets the shared passage values before Back_Form; errors during close are ignored.
    ''' </summary>
    Private Sub Gestionebustepagadipendenti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        N_transizione = 0
        Sede_Passaggio = 0
        Back_Form()
    End Sub
    Private Sub InailDatore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InailDatore.Enter
        On Error Resume Next
        ' Prefills the employer share as total minus employee share; "+ 0" forces the text to a
        ' number. Example: TotaleInail 120,50 and InailDipendente 20,25 give 100,25. Non-numeric
        ' text leaves the box unchanged because errors are skipped. Selecting the text lets typing
        ' replace it.
        InailDatore.Text = Math.Round(TotaleInail.Text + 0 - (InailDipendente.Text + 0), 2)
        With InailDatore
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Only Enter (13) acts: the key is swallowed, the value normalised by ControllaVirgola and
    ''' shown with 2 decimals (non-numeric text becomes 0), totals are recomputed and focus moves on
    ''' to AltriFondiDipendente.
    ''' </summary>
    Private Sub InailDatore_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles InailDatore.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(InailDatore.Text) Then
                ImportoConVirgola = InailDatore.Text
                ControllaVirgola(ImportoConVirgola)
                InailDatore.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                InailDatore.Text = FormatNumber(0, 2)
            End If
            Calcola_Inail_Totale_1()
            Totale_busta()
            AltriFondiDipendente.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Net pay is recomputed before the text is selected, so the field shows its reformatted value.
    ''' </summary>
    Private Sub InailDipendente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InailDipendente.Enter
        Totale_busta()
        With InailDipendente
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Same Enter handling as the employer field, but errors are ignored here and focus goes to
    ''' InailDatore.
    ''' </summary>
    Private Sub InailDipendente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles InailDipendente.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error Resume Next
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(InailDipendente.Text) Then
                ImportoConVirgola = InailDipendente.Text
                ControllaVirgola(ImportoConVirgola)
                InailDipendente.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                InailDipendente.Text = FormatNumber(0, 2)
            End If
            Calcola_Inail_Totale_1()
            Totale_busta()
            InailDatore.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Same total-minus-employee prefill as InailDatore, using the INPS fields.
    ''' </summary>
    Private Sub InpsDatore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InpsDatore.Enter
        On Error Resume Next
        InpsDatore.Text = Math.Round(TotaleInps.Text + 0 - (InpsDipendente.Text + 0), 2)
        With InpsDatore
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Unlike the INAIL handlers, this one does not call Totale_busta; it moves to ImponibileInail.
    ''' </summary>
    Private Sub InpsDatore_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles InpsDatore.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(InpsDatore.Text) Then
                ImportoConVirgola = InpsDatore.Text
                ControllaVirgola(ImportoConVirgola)
                InpsDatore.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                InpsDatore.Text = FormatNumber(0, 2)
            End If
            Calcola_inps_Totale_1()
            ImponibileInail.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Entering this field also re-reads the gross from the stored detail rows and redraws the
    ''' detail view.
    ''' </summary>
    Private Sub InpsDipendente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InpsDipendente.Enter
        Totale_busta()
        With InpsDipendente
            .Select(0, Len(.Text))
        End With
        St_TotaleEmolumento()
        Ridimensiona_dettaglio()

    End Sub
    ''' <summary>
    ''' Tab (9) just moves to InpsDatore without formatting. Enter formats the value, runs
    ''' Calcola_inps_Totale rather than the _1 variant, recomputes net pay and prefills InpsDatore
    ''' with the total minus the employee share.
    ''' </summary>
    Private Sub InpsDipendente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles InpsDipendente.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 9 Then
            eventArgs.Handled = True
            InpsDatore.Focus()
        ElseIf KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(InpsDipendente.Text) Then
                ImportoConVirgola = InpsDipendente.Text
                ControllaVirgola(ImportoConVirgola)
                InpsDipendente.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                InpsDipendente.Text = FormatNumber(0, 2)
            End If
            Calcola_inps_Totale()
            Totale_busta()
            InpsDatore.Text = Math.Round(TotaleInps.Text + 0 - (InpsDipendente.Text + 0), 2)
            InpsDatore.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Recomputes IrpefNetta and the two net figures from the text boxes. Example: gross 2000,
    ''' other funds 50, INPS 183,80, IRPEF 300, advances 100, arrears 150 now and 50 before:
    ''' NettoInBusta = 2000-50-183,80-300-100+100 = 1466,20. EmolumentoNetto leaves out advances and
    ''' other deductions, giving 1566,20.
    ''' </summary>
    Private Sub Totale_busta()

        On Error Resume Next
        ' Non-numeric fields are reset to zero text so the subtraction below has a value for every
        ' term; other errors are skipped by Resume Next.
        If Not IsNumeric(Emolumentolordo.Text) Then Emolumentolordo.Text = "0,00"
        If Not IsNumeric(TotaleImponibile.Text) Then TotaleImponibile.Text = "0,00"
        If Not IsNumeric(InpsDipendente.Text) Then InpsDipendente.Text = "0,00"
        If Not IsNumeric(InailDipendente.Text) Then InailDipendente.Text = "0,00"
        If Not IsNumeric(InpsDatore.Text) Then InpsDatore.Text = "0,00"
        If Not IsNumeric(InailDatore.Text) Then InailDatore.Text = "0,00"
        If Not IsNumeric(InailTotale.Text) Then InailTotale.Text = "0,00"
        If Not IsNumeric(Acconti.Text) Then Acconti.Text = "0,00"
        If Not IsNumeric(ArrAttuale.Text) Then ArrAttuale.Text = "0,00"
        If Not IsNumeric(ArrPrecedente.Text) Then ArrPrecedente.Text = "0,00"
        If Not IsNumeric(AltriFondiDipendente.Text) Then AltriFondiDipendente.Text = "0,00"
        If Not IsNumeric(AltriFondiDatore.Text) Then AltriFondiDatore.Text = "0,00"
        If Not IsNumeric(AltreTrattenute.Text) Then AltreTrattenute.Text = "0,00"

        ' IrpefNetta restarts at zero and accumulates the eight ImpIrpef boxes. Those are
        ' defaulted only when IsNt is true, not when they merely hold non-numeric text.
        IrpefNetta.Text = "0,00"
        IrpefNetta.Text = "0,00"

        If IsNt(ImpIrpef7.Text) Then ImpIrpef7.Text = "0,00"
        If IsNt(ImpIrpef6.Text) Then ImpIrpef6.Text = "0,00"
        If IsNt(ImpIrpef5.Text) Then ImpIrpef5.Text = "0,00"
        If IsNt(ImpIrpef4.Text) Then ImpIrpef4.Text = "0,00"
        If IsNt(ImpIrpef3.Text) Then ImpIrpef3.Text = "0,00"
        If IsNt(ImpIrpef2.Text) Then ImpIrpef2.Text = "0,00"
        If IsNt(ImpIrpef1.Text) Then ImpIrpef1.Text = "0,00"
        If IsNt(ImpIrpef0.Text) Then ImpIrpef0.Text = "0,00"


        ' Running sum, reformatted to 2 decimals after each addition, so each partial result is
        ' rounded before the next term is added.
        IrpefNetta.Text = FormatNumber(IrpefNetta.Text + 0 + (ImpIrpef0.Text + 0), 2)
        IrpefNetta.Text = FormatNumber(IrpefNetta.Text + 0 + (ImpIrpef1.Text + 0), 2)
        IrpefNetta.Text = FormatNumber(IrpefNetta.Text + 0 + (ImpIrpef2.Text + 0), 2)
        IrpefNetta.Text = FormatNumber(IrpefNetta.Text + 0 + (ImpIrpef3.Text + 0), 2)
        IrpefNetta.Text = FormatNumber(IrpefNetta.Text + 0 + (ImpIrpef4.Text + 0), 2)
        IrpefNetta.Text = FormatNumber(IrpefNetta.Text + 0 + (ImpIrpef5.Text + 0), 2)
        IrpefNetta.Text = FormatNumber(IrpefNetta.Text + 0 + (ImpIrpef6.Text + 0), 2)
        IrpefNetta.Text = FormatNumber(IrpefNetta.Text + 0 + (ImpIrpef7.Text + 0), 2)

        If IsNumeric(ArrPrecedente.Text) Then ArrPrecedente.Text = FormatNumber(ArrPrecedente.Text, 2)
        If IsNumeric(ArrAttuale.Text) Then ArrAttuale.Text = FormatNumber(ArrAttuale.Text, 2)
        If IsNumeric(TotaleImponibile.Text) Then TotaleImponibile.Text = FormatNumber(TotaleImponibile.Text, 2)

        If IsNumeric(Emolumentolordo.Text) Then Emolumentolordo.Text = FormatNumber(Emolumentolordo.Text, 2)
        If IsNumeric(InpsDipendente.Text) Then InpsDipendente.Text = FormatNumber(InpsDipendente.Text, 2)
        If IsNumeric(InailDipendente.Text) Then InailDipendente.Text = FormatNumber(InailDipendente.Text, 2)
        If IsNumeric(IrpefNetta.Text) Then IrpefNetta.Text = FormatNumber(IrpefNetta.Text, 2)
        If IsNumeric(Acconti.Text) Then Acconti.Text = FormatNumber(Acconti.Text, 2)
        If IsNumeric(AltreTrattenute.Text) Then AltreTrattenute.Text = FormatNumber(AltreTrattenute.Text, 2)
        If IsNumeric(AltriFondiDipendente.Text) Then AltriFondiDipendente.Text = FormatNumber(AltriFondiDipendente.Text, 2)
        ' The total routines run after all inputs are formatted, so they read the normalised
        ' values.
        Calcola_inps_Totale_1()
        Calcola_AltriFondi_Totale_1()
        Calcola_Inail_Totale_1()
        Calcola_irpef()
        ' If either gross or taxable amount is empty, it takes the other one's value.
        If IsNt(TotaleImponibile.Text) Then TotaleImponibile.Text = Emolumentolordo.Text
        If IsNt(Emolumentolordo.Text) Then Emolumentolordo.Text = TotaleImponibile.Text

        Dim VarArretratoNetto As Double
        Dim VarArretratoNettoPrecedente As Double
        ' Net arrears are current minus previous, rounded to 2 decimals, and added to both net
        ' figures.
        VarArretratoNetto = ArrAttuale.Text
        VarArretratoNettoPrecedente = ArrPrecedente.Text
        VarArretratoNetto = Math.Round(VarArretratoNetto - VarArretratoNettoPrecedente, 2)

        NettoInBusta.Text = FormatNumber(Emolumentolordo.Text - AltriFondiDipendente.Text - InpsDipendente.Text - InailDipendente.Text - IrpefNetta.Text - Acconti.Text - AltreTrattenute.Text + VarArretratoNetto, 2)
        EmolumentoNetto.Text = FormatNumber(Emolumentolordo.Text - AltriFondiDipendente.Text - InpsDipendente.Text - InailDipendente.Text - IrpefNetta.Text + VarArretratoNetto, 2)

    End Sub
    ''' <summary>
    ''' Option10 to Option12 act as one exclusive group. Unchecking the others fires their handlers
    ''' with Checked False, so CaricaConti runs once per selection.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaConti()
        End If

    End Sub
    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            CaricaConti()
        End If

    End Sub
    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            CaricaConti()
        End If

    End Sub
    Private Sub St_TotaleEmolumento()
        ' Gross equals the sum of eurodepositi over every detail row of the slip, with null rows
        ' excluded. The value is read by index 0, so the alias name plays no part.
        sql = "SELECT Sum(" & Tabella_Buste & ".eurodepositi) AS SommaDiPercentualeProgetto FROM " & Tabella_Buste & " where idbusta=" & Id_Busta & " and not eurodepositi is null"
        rrcd10.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' SQL SUM over no rows returns one row with NULL, which the IsNt branch turns into 0,00.
        If Not rrcd10.EOF Then
            If Not IsNt(rrcd10.Fields(0).Value) Then
                Emolumentolordo.Text = FormatNumber(rrcd10.Fields(0).Value, 2)
            Else
                Emolumentolordo.Text = "0,00"
            End If
        Else
            Emolumentolordo.Text = "0,00"
        End If
        rrcd10.Close()

    End Sub
    ''' <summary>
    ''' Validates the header in order: debit/credit type, slip date, then contact, site, currency
    ''' and project. Each failure sets Errore_Dati and returns before RegistraStipendi runs.
    ''' </summary>
    Private Sub Registra()

        If Not (Combo1.Text = "Debito" Or Combo1.Text = "Credito") Then
            MsgBox(S_DebitoCredito())
            Errore_Dati = True
            Exit Sub
        End If

        If Not IsDate(Databusta.Text) Then
            MsgBox(S_WrongDate())
            Databusta.Focus()
            Errore_Dati = True
            Exit Sub
        End If
        If IsNt(C_Contatto) Or IsNt(C_SedeCompetenza) Or IsNt(C_Valuta) Then GoTo errore
        ' Both account ids are looked up from the contact through the shared Variabile_passaggio.
        If Not IsNt(C_Contatto) Then
            Variabile_passaggio = C_Contatto
            C_Conto = IdContoRiLeggi(Variabile_passaggio)
            c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)

        Else
            GoTo errore

        End If
        If IsNt(C_ProgettoRendiconto) Then GoTo errore


        RegistraStipendi()

        ' After registration the two temporary slip tables are emptied; errors in this cleanup are
        ' ignored.
        On Error Resume Next
        Apri_SCTemp()
        EseguiSqlCommTmp("delete from BusteTestaTmp")
        EseguiSqlCommTmp("delete  from BusteDettaglioTmp")

uscita:
        Exit Sub
errore:
        MsgBox(S_NonCompleto())
        Errore_Dati = True
        Exit Sub


errore_salvataggio:
        Errore_Dati = True
        Resume uscita

    End Sub
End Class
