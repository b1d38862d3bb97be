' Loads the header of a VAT-flagged transaction into the form, totals the invoice and handles the
' account combo. All four query paths keep only the temp-table rows with TraIva=1, reading from
' the table named in NomeTemp. Visualizza_Intestazione fills the controls and sets tipoiva, which
' LeggiC_Totalefattura and DCBitem_Enter then use to choose a sign or an account row. The methods
' share module-level state such as sql, TblInput, C_Conto and C_Contatto. LeggiC_Totalefattura,
' F_TotaleFattura and DCBitem_Enter all reuse the recordset rrcd21, so each closes it before
' another can open it.
Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads only the first matching row of the temp table, fills the header controls, then
    ''' resolves the stored ids to display text through CaricaValore. It then sets Intra from the
    ''' VAT sezionale and finds the linked transaction number. Errors never stop the method: they
    ''' either resume silently or go to L0, which resumes at the next statement.
    ''' </summary>
    Private Sub Visualizza_Intestazione()
        On Error Resume Next
        ' The table name is concatenated into the SQL. Conti and gruppicoge are LEFT JOINed, so a
        ' row with no matching account or group still comes back, with null names.
        sql = "SELECT " & NomeTemp & ".IDTransazione,"
        sql = sql & "" & NomeTemp & ".SezIva,"
        sql = sql & vbCrLf & "" & NomeTemp & ".TipoIva,"
        sql = sql & vbCrLf & "" & NomeTemp & ".NumeroFattura,"
        sql = sql & vbCrLf & "" & NomeTemp & ".NumeroFatturaAcquisto,"
        sql = sql & vbCrLf & "" & NomeTemp & ".DataFattura,"
        sql = sql & vbCrLf & "" & NomeTemp & ".TraIva,"
        sql = sql & vbCrLf & "" & NomeTemp & ".Aliquota,"
        sql = sql & vbCrLf & "" & NomeTemp & ".QuotaDeduzione,"
        sql = sql & vbCrLf & "" & NomeTemp & ".tassoCambio,"
        sql = sql & vbCrLf & " gruppicoge.BudgetItem +' ' +  gruppicoge.Dettagli as budgetitem,"
        sql = sql & vbCrLf & " conti.NomeConto  ,"
        sql = sql & vbCrLf & "" & NomeTemp & ".Description,"
        sql = sql & vbCrLf & "" & NomeTemp & ".Ref_Nr, "
        sql = sql & vbCrLf & "" & NomeTemp & ".ImportoDepositi,"
        sql = sql & vbCrLf & "" & NomeTemp & ".ImportoPrelievi, "
        sql = sql & vbCrLf & "" & NomeTemp & ".EuroDepositi, "
        sql = sql & vbCrLf & "" & NomeTemp & ".EuroPrelievi,"
        sql = sql & vbCrLf & "" & NomeTemp & ".DataReport,"
        sql = sql & vbCrLf & "" & NomeTemp & ".IdValuta, "
        sql = sql & vbCrLf & "" & NomeTemp & ".idprogetto, "
        sql = sql & vbCrLf & "" & NomeTemp & ".idprogettorendiconto,"
        sql = sql & vbCrLf & "" & NomeTemp & ".NumeroTransazione, "
        sql = sql & vbCrLf & "" & NomeTemp & ".Datatransazione, "
        sql = sql & vbCrLf & "" & NomeTemp & ".idconto,"
        sql = sql & vbCrLf & "" & NomeTemp & ".idcontatto ,"
        sql = sql & vbCrLf & "" & NomeTemp & ".idsede,"
        sql = sql & vbCrLf & "" & NomeTemp & ".idgruppo,"
        sql = sql & vbCrLf & "" & NomeTemp & ".idsedecompetenza, "
        sql = sql & vbCrLf & "" & NomeTemp & ".idpagamento, "
        sql = sql & vbCrLf & "" & NomeTemp & ".idsedeamm, "
        sql = sql & vbCrLf & "" & NomeTemp & ".idautonumber "
        sql = sql & vbCrLf & " FROM "
        sql = sql & NomeTemp
        sql = sql & vbCrLf & "LEFT JOIN Conti ON " & NomeTemp & ".IDConto = Conti.IdConto "
        sql = sql & vbCrLf & " left JOIN gruppicoge ON " & NomeTemp & ".idGruppo = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & " where " & NomeTemp & ".TraIva=1"

        Dim Rs30 As ADODB.Recordset = rrcd30
        Rs30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rs30.EOF Then
            ' Starts at 0 so that a null idtransazione leaves 0 rather than a value from an
            ' earlier load.
            N_riga_intestazione = 0
            ' From here a failing field read jumps to L0 and resumes at the next assignment, so
            ' the later fields are still loaded.
            On Error GoTo L0
            Data.Text = Rs30.Fields("dataTransazione").Value
            Data_report.Text = Rs30.Fields("DataReport").Value
            C_Valuta = Rs30.Fields("IdValuta").Value
            DataFattura.Text = Rs30.Fields("DataFattura").Value
            If Not IsNt(Rs30.Fields("NumerofatturaAcquisto").Value) Then
                NumeroFattura.Text = Rs30.Fields("NumerofatturaAcquisto").Value
            End If

            C_SedeAmm = Rs30.Fields("idsedeamm").Value
            C_Pagamento = Rs30.Fields("idpagamento").Value


            C_SedeCompetenza = Rs30.Fields("idsedecompetenza").Value
            C_ProgettoRendiconto = Rs30.Fields("idprogettorendiconto").Value
            C_TipoIva = Rs30.Fields("tipoiva").Value
            Combo4.Text = C_TipoIva
            C_Sezionale_Iva = Rs30.Fields("SezIva").Value
            Sezionale_Iva = C_Sezionale_Iva

            ' The trimmed copy is the value that LeggiC_Totalefattura and DCBitem_Enter compare
            ' against "A", "V", "VR" and so on.
            tipoiva = Trim(C_TipoIva)

            If Not IsNt(Rs30.Fields("NumeroFattura").Value) Then
                NrFattura.Text = Rs30.Fields("NumeroFattura").Value
            End If
            If Not IsNt(Rs30.Fields("idtransazione").Value) Then
                N_riga_intestazione = Rs30.Fields("idtransazione").Value
            End If
            ' Shows the sezionale as "id - description". Later in this method the text is replaced
            ' by the second lookup format.
            DCSezionale.Text = (Sezionale_Iva & " - " & CaricaValore("IvaSezionale", " descrizione", "Id", Sezionale_Iva))

            If Not IsNt(Rs30.Fields("numerotransazione").Value) Then
                Nrmov.Text = Rs30.Fields("numerotransazione").Value
            End If

            If Not IsNt(Rs30.Fields("idContatto").Value) Then
                C_Contatto = Rs30.Fields("idContatto").Value
            End If
            If Not IsNt(Rs30.Fields("NumerofatturaAcquisto").Value) Then
                NumeroFattura.Text = Rs30.Fields("NumerofatturaAcquisto").Value
            End If


            If Not IsNt(Rs30.Fields("Description").Value) Then
                DescrizioneRiga.Text = Rs30.Fields("Description").Value
            End If

            If Not IsNt(Rs30.Fields("Ref_Nr").Value) Then
                Ref_Nr.Text = Rs30.Fields("Ref_Nr").Value
            End If
            ' Back to silent resume, so a TassoCambio value that cannot be formatted leaves the
            ' text box unchanged.
            On Error Resume Next
            If Not IsNt(Rs30.Fields("TassoCambio").Value) Then
                ' Formats with six decimals; for example 1.1 shows as 1.100000.
                TassoCambio.Text = FormatNumber(Rs30.Fields("TassoCambio").Value, 6)
            End If
        End If

        Rs30.Close()
        Rs30 = Nothing


        ' These lookups also run when no row was found, and then they use whatever C_ values were
        ' already held.
        ComboBox1.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
        DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        ' LEFT(CAST(id ...), 2) keeps the first two characters of the id, so id 123 with
        ' description "Acquisti" displays as "12 Acquisti".
        DCSezionale.Text = CaricaValore("ivasezionale", "LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione", "id", Sezionale_Iva)

        ' Resets on every load. It becomes True whenever IsNt returns False for the sezionale's
        ' Intra field, whatever that field's value is.
        Intra = False

        On Error GoTo L0
        ' The id goes in unquoted, so C_Sezionale_Iva must hold a numeric value for the query to
        ' parse.
        sql = "Select * from IvaSezionale WHERE ID =" & C_Sezionale_Iva
        Dim Rs0 As ADODB.Recordset = rrcd0
        Rs0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rs0.EOF Then
            If Not IsNt(Rs0.Fields("Intra").Value) Then
                Intra = True
            End If
        End If

        Rs0.Close()
        Rs0 = Nothing

        ' The counter comes from N_transizione rather than from the row just read. The linked
        ' number defaults to 0 when no partitadoppiaCollegate row matches.
        Nr_ContatorePd = N_transizione
        Nr_ContatorePdGC = 0

        Dim Rs3 As ADODB.Recordset
        Rs3 = New ADODB.Recordset

        Dim SqlCollegate As String
        SqlCollegate = "select * from partitadoppiaCollegate "
        SqlCollegate = SqlCollegate & " where ("
        SqlCollegate = SqlCollegate & " numerotransazione = " & Nr_ContatorePd
        ' The filter on Sede_Passaggio limits the match to one site. Only the first match's
        ' numerotransazione1 is used.
        SqlCollegate = SqlCollegate & " ) and idsede = " & Sede_Passaggio

        Rs3.Open(SqlCollegate, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rs3.EOF Then
            Nr_ContatorePdGC = Rs3.Fields("numerotransazione1").Value
        End If

        Rs3.Close()
        Rs3 = Nothing

        On Error Resume Next
        ' NrPr is filled from the same counter and site used for the linked-row search.
        NrPr.Text = F_NrPr(Nr_ContatorePd, Sede_Passaggio)
        Exit Sub
L0:
        Resume Next
    End Sub
    Private Function LeggiC_Totalefattura() As Decimal
        ' The sign follows the VAT type: A and VR total withdrawals minus deposits, V, RA and AR
        ' total deposits minus withdrawals. For example, a type A row with EuroPrelievi 122 and
        ' EuroDepositi 0 gives 122.00. Any other type returns 0 without running a query.
        If tipoiva = "A" Or tipoiva = "VR" Then
            TblInput = "SELECT Sum([EuroPrelievi]-[EuroDepositi]) AS TotaleFattura FROM  " & NomeTemp & " WHERE ((( " & NomeTemp & ".TraIva)=1))"
        ElseIf tipoiva = "V" Or tipoiva = "RA" Or tipoiva = "AR" Then
            TblInput = "SELECT Sum([EuroDepositi]-[EuroPrelievi]) AS TotaleFattura FROM  " & NomeTemp & " WHERE ((( " & NomeTemp & ".TraIva)=1))"
        Else
            LeggiC_Totalefattura = 0
            Exit Function
        End If
        ' On error the description is shown and execution continues, so the function returns
        ' whatever value it holds at that point.
        On Error GoTo L0
        ' rrcd21 is shared with other methods and is closed below before the function returns.
        rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
        ' A sum over no rows comes back as a single null row, which is why the null check keeps
        ' the result at 0.
        LeggiC_Totalefattura = 0
        If Not rrcd21.EOF Then
            rrcd21.MoveFirst()
            If Not IsNt(rrcd21.Fields("TotaleFattura").Value) Then
                LeggiC_Totalefattura = rrcd21.Fields("TotaleFattura").Value
            Else
                LeggiC_Totalefattura = 0
            End If
        End If
        rrcd21.Close()
        ' Decimal rounding here is to even, so 10.125 becomes 10.12 and 10.135 becomes 10.14.
        LeggiC_Totalefattura = Math.Round(LeggiC_Totalefattura, 2)
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
        Exit Function
    End Function
    ''' <summary>
    ''' Returns True when at least one TraIva=1 row exists in the temp table. It returns False when
    ''' there is none, or when the query fails before the flag is set.
    ''' </summary>
    Private Function F_TotaleFattura() As Boolean
        On Error GoTo L0
        F_TotaleFattura = False
        TblInput = "SELECT Traiva FROM  " & NomeTemp & " WHERE  " & NomeTemp & ".TraIva=1"
        rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
        If Not rrcd21.EOF Then
            F_TotaleFattura = True
        End If
        rrcd21.Close()
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
        Exit Function
    End Function
    ''' <summary>
    ''' Pressing Delete clears the chosen account: C_Conto goes to 0 and the combo text is emptied.
    ''' </summary>
    Private Sub DCBItem_KeyUp(sender As Object, e As KeyEventArgs) Handles DCBItem.KeyUp
        If e.KeyValue = Keys.Delete Then

            C_Conto = 0
            DCBItem.Text = ""
        Else
        End If

    End Sub
    ''' <summary>
    ''' Runs when the user commits a pick. It copies the bound value into C_Conto and sends focus to
    ''' the badge/contact combo or to Ref_Nr, depending on F_UsaBadge and F_UsaContatto.
    ''' </summary>
    Private Sub DCBitem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem.SelectionChangeCommitted


        If DCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_Conto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        If IsNt(C_Conto) Then
            Exit Sub
        End If
        If Not IsNt(C_Conto) Then
            ' If F_UsaBadge returns True, the badge combo is shown and enabled. Otherwise, if
            ' F_UsaContatto returns False, the contact is cleared to 0 and focus skips ahead to
            ' Ref_Nr.
            If F_UsaBadge(C_Conto) Then
                Label15.Text = "Badge"
                DcBadge.Enabled = True
                DcBadge.Visible = True
                DcBadge.Visible = True
                ' FromOle(&HFFFFFF) gives white, so the re-enabled combo no longer looks disabled.
                DcBadge.BackColor = ColorTranslator.FromOle(&HFFFFFF)
                DcBadge.Focus()
                DcBadge.Focus()
            ElseIf Not F_UsaContatto(C_Conto) Then
                C_Contatto = 0
                DcBadge.Text = "Seleziona"
                Ref_Nr.Focus()
            Else
                DcBadge.Enabled = True
                DcBadge.Focus()
            End If
        End If

        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
        Exit Sub
    End Sub
    ''' <summary>
    ''' Decides the account when the combo gets focus, using the Tipo of the VAT treatment in
    ''' C_traiva (0 when C_traiva fails the IsNt test). With Tipo 1 the account comes from the
    ''' contact's registry type. Above 89 it comes from ivaTabellaContiUtili. Any other value loads
    ''' the full list through CaricaDcBitem.
    ''' </summary>
    Private Sub DCBitem_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DCBItem.Enter
        Dim C_TipoConto As Double
        On Error Resume Next
        C_TipoConto = 0
        If Not IsNt(C_traiva) Then
            C_TipoConto = CaricaValore("ivatrattamento", "Tipo", "IdAutoNumber", C_traiva)
        End If

        ' With Tipo 1 and no contact yet, focus moves to the contact combo first so that a contact
        ' can be chosen.
        If C_TipoConto = 1 And IsNt(C_Contatto) Then
            DataCombo2.Focus()
        ElseIf C_TipoConto = 1 Then
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica"
            TblInput = TblInput & vbCrLf & ", tipoanagrafica.IDConto"
            TblInput = TblInput & vbCrLf & " FROM "
            TblInput = TblInput & vbCrLf & " contatti "
            TblInput = TblInput & vbCrLf & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  "
            ' Joins the contact to its registry type and takes that type's IDConto as the account.
            ' The combo is then reloaded with just that one account.
            TblInput = TblInput & vbCrLf & " where idcontatto = " & C_Contatto
            rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd21.EOF Then

                C_Conto = rrcd21.Fields("idconto").Value
                DataFattura.Focus()
            End If
            rrcd21.Close()

            sql = "select idconto, nomeconto + ' ' + contoreport as NomeConto from Conti where idconto =" & C_Conto
            CaricaCB(DCBItem, sql, "NomeConto", "Idconto")
            On Error Resume Next

            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

            Ref_Nr.Focus()
        Else

            ' Example: Tipo 90 with tipoiva "V" reads the ivaTabellaContiUtili row with id 2 and
            ' uses its idconto as the account.
            If C_TipoConto > 89 Then
                DCBItem.Enabled = True
                IdContoiva = 0
                Dim rs0 As ADODB.Recordset = rrcd0

                TblInput = "SELECT idconto, idconto1 FROM ivaTabellaContiUtili"
                ' For types matching neither condition, such as "RA", no WHERE clause is added,
                ' and the first row returned is used.
                If tipoiva = "A" Or tipoiva = "AR" Then
                    TblInput = TblInput & " where id = 1"
                End If
                If tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then
                    TblInput = TblInput & " where id = 2"
                End If

                rs0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' The field is read without an EOF check. If it fails, the later On Error Resume
                ' Next statements do not cover this line, and the earlier silent resume is the one
                ' in effect.
                IdContoiva = rs0.Fields("idconto").Value
                C_Conto = IdContoiva
                rs0.Close()
                rs0 = Nothing
                sql = "select idconto, nomeconto + ' ' + contoreport as NomeConto from Conti where idconto =" & C_Conto
                CaricaCB(DCBItem, sql, "NomeConto", "Idconto")
                On Error Resume Next
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            Else
                DCBItem.Enabled = True
                CaricaDcBitem()
            End If
            ' An account already chosen is shown by name; otherwise the combo shows "Seleziona".
            If Not IsNt(C_Conto) Then
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            Else
                DCBItem.Text = "Seleziona"
            End If
            ' Selects the whole text so that typing replaces it rather than appending to it.
            DCBItem.Select(0, Len(DCBItem.Text))
        End If
    End Sub
    ''' <summary>
    ''' Enter and Tab are swallowed, and they route focus in the same way as committing a selection.
    ''' The character codes 13 and 9 are equal to Keys.Enter and Keys.Tab.
    ''' </summary>
    Private Sub DCBitem_KeyPress(eventSender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            e.Handled = True
            ' No account yet: the key is swallowed and nothing else happens.
            If IsNt(C_Conto) Then
            ElseIf Not IsNt(C_Conto) Then
                If F_UsaBadge(C_Conto) Then
                    Label15.Text = "Badge"
                    DcBadge.Enabled = True
                    DcBadge.Visible = True
                    DcBadge.Visible = True
                    DcBadge.BackColor = ColorTranslator.FromOle(&HFFFFFF)
                    DcBadge.Focus()
                    DcBadge.Focus()
                ElseIf Not F_UsaContatto(C_Conto) Then
                    C_Contatto = 0
                    DcBadge.Text = "Seleziona"
                    Ref_Nr.Focus()
                Else
                    DcBadge.Enabled = True
                    DcBadge.Focus()
                End If
            End If
        Else
        End If
    End Sub

End Class
