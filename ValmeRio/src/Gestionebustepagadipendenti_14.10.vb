' Loads one pay slip's header into the form and posts the slip's income-tax lines as accounting
' transactions. Visualizza reads the bustetesta row for Id_Busta and fills the contact, offices,
' dates, INPS and INAIL amounts, shares and rates. It then picks the reporting project and its
' office, and ends by calling Totale_busta. Along the way it sets the shared fields C_Contatto,
' C_SedeCompetenza, C_SedeAmm, N_transizione, Sede_Passaggio, C_ProgettoRendiconto and C_Valuta,
' which ContabilizzaIrpef later copies into the rows it adds to rrcd4. ContabilizzaIrpef reads the
' slip's bustepagairpef lines in idautonumber order and writes one transaction per line, with the
' debit or credit choice in Combo1 deciding the column.
Partial Friend Class Gestionebustepagadipendenti_14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Posts each income-tax line of the slip as one accounting transaction. It relies on
    ''' Visualizza having loaded the offices, project, contact, transaction number and local office
    ''' first. If any statement fails, the error is shown, the pending line is cancelled and the
    ''' recordset is closed.
    ''' </summary>
    Private Sub ContabilizzaIrpef()
        Dim kk As New ADODB.Recordset
        On Error GoTo ErrContabilizza

      
        ' Lines whose Dare plus Avere is zero are skipped, but a line with equal nonzero amounts
        ' passes: Dare 10 and Avere 10 sum to 20, so it is posted with a net of 0.
        sql = "Select * from bustepagairpef where idconto > 0 and idbusta=" & Id_Busta & " and not (importodare+Importoavere) = 0 order by idautonumber"
        kk.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While kk.EOF = False
            rrcd4.AddNew()
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("dataTransazione").Value = Databusta.Text
            Descrizione_Busta = "On.Fisc. " & collaboratore & "  " & Databusta.Text
            ' The description is cut to its first 60 characters when it is longer.
            If Len(Descrizione_Busta) < 61 Then

                rrcd4.Fields("Description").Value = Descrizione_Busta

            Else

                rrcd4.Fields("Description").Value = Mid(Descrizione_Busta, 1, 60)

            End If
            rrcd4.Fields("Ref_Nr").Value = ""
            If Not IsDBNull(NrPr.Text) Then


                rrcd4.Fields("NrPr").Value = NrPr.Text

            End If


            ' Group and project are derived from the line's account through Conto_Collegato and
            ' Progetto_Collegato.
            rrcd4.Fields("idconto").Value = kk.Fields("idconto").Value
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)



            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("DataReport").Value = Me.DataReport.Text

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            'ingresso spese competenza del mese
            If Combo1.Text = "Debito" Then
                rrcd4.Fields("europrelievi").Value = kk.Fields("ImportoAvere").Value - kk.Fields("ImportoDare").Value

            Else
                rrcd4.Fields("eurodepositi").Value = kk.Fields("ImportoAvere").Value - kk.Fields("ImportoDare").Value


            End If

            ' A negative net is moved to the opposite column as a positive value. Example: Debito
            ' with Avere 50 and Dare 80 gives withdrawals of -30, which becomes deposits of 30 and
            ' withdrawals of 0; the next check then finds deposits positive and leaves them alone.
            If rrcd4.Fields("europrelievi").Value < 0 Then

                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)

                rrcd4.Fields("europrelievi").Value = 0

            End If

            If rrcd4.Fields("eurodepositi").Value < 0 Then

                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)

                rrcd4.Fields("eurodepositi").Value = 0

            End If

            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Sede_Passaggio
            rrcd4.Fields("numerotransazione").Value = N_transizione
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd4.Fields("idprogettoadmin").Value = 0
            ' The badge is filled only for accounts where F_UsaBadge is true, and it is taken from
            ' the slip's contact C_Contatto, even though idContatto itself is stored as 0.
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' For currency 1001 the euro amounts are copied into the local-amount columns; for any
            ' other currency those columns stay 0.
            If rrcd4.Fields("IdValuta").Value = 1001 Then

                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value


            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            Cn_rcd1Update(rrcd4)
            kk.MoveNext()
        Loop
        kk.Close()
        kk = Nothing
        Exit Sub

ErrContabilizza:
        MsgBox(Err.Description)
        If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        If kk.State = ADODB.ObjectStateEnum.adStateOpen Then kk.Close()
        kk = Nothing

    End Sub
    ''' <summary>
    ''' Always sets the currency to 1001; Visualizza calls this right after reading IdValuta, so the
    ''' stored currency is replaced.
    ''' </summary>
    Private Sub Carica_Valuta()



        C_Valuta = 1001

    End Sub
    Private Sub Visualizza()

        Dim cnb As New ADODB.Recordset
        Dim rst As ADODB.Recordset

        rst = New ADODB.Recordset
        rst.Open("Select * from bustetesta where idbusta=" & Id_Busta, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' The slip row is read without an EOF check, so Id_Busta must exist; any error before the
        ' On Error Resume Next below goes to the caller.
        C_Contatto = rst.Fields("idContatto").Value
        DataCombo1.Text = CaricaValore("Contatti", "nomesocietà", "idcontatto", C_Contatto)
        TipoAnagrafica = CaricaValore("Contatti", "idtipoanagrafica", "idcontatto", C_Contatto)
        If IsNt(C_Contatto) = False Then
            Variabile_passaggio = C_Contatto
            C_Conto = IdContoRiLeggi(Variabile_passaggio)
            c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
        End If

        Me.Combo1.Text = rst.Fields("Debito_Credito").Value
        Me.Databusta.Text = rst.Fields("databusta").Value
        If IsDate(rst.Fields("DataReport").Value) Then Me.DataReport.Text = rst.Fields("DataReport").Value
        ' From here on, a failing statement is skipped and the next one runs, so a missing or null
        ' field leaves its target with the value it had before.
        On Error Resume Next
        C_SedeCompetenza = rst.Fields("idsede").Value
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        C_SedeAmm = rst.Fields("idsedeamm").Value
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        cnb = Nothing
        NumeroTransazione.Text = rst.Fields("numerotransazione").Value
        N_transizione = rst.Fields("numerotransazione").Value
        ' Sede_Passaggio is the local office that ContabilizzaIrpef later writes as idsede on each
        ' posted line.
        Sede_Passaggio = rst.Fields("idsedelocale").Value
        Me.InpsDipendente.Text = FormatNumber(rst.Fields("InpsDipendente").Value, 2)
        Me.InailDipendente.Text = FormatNumber(rst.Fields("InailDipendente").Value, 2)
        Me.InpsDatore.Text = FormatNumber(rst.Fields("InpsDatore").Value, 2)
        Me.InailDatore.Text = FormatNumber(rst.Fields("InailDatore").Value, 2)
        Me.AltreTrattenute.Text = FormatNumber(rst.Fields("AltreTrattenute").Value, 2)
        Me.Acconti.Text = FormatNumber(rst.Fields("Acconti").Value, 2)
        ' InpsTotale and TotaleInps receive the same sum, as do InailTotale and TotaleInail.
        Me.InpsTotale.Text = FormatNumber(rst.Fields("InpsDatore").Value + rst.Fields("inpsdipendente").Value, 2)
        ' INAIL and INPS totals are shown with 2 decimals.
        Me.InailTotale.Text = FormatNumber(rst.Fields("InailDatore").Value + rst.Fields("InailDipendente").Value, 2)
        Me.TotaleInps.Text = FormatNumber(rst.Fields("InpsDatore").Value + rst.Fields("inpsdipendente").Value, 2)
        Me.TotaleInail.Text = FormatNumber(rst.Fields("InailDatore").Value + rst.Fields("InailDipendente").Value, 2)


        ImponibileInps.Text = FormatNumber(0, 2)
        ImponibileInail.Text = FormatNumber(0, 2)
        AltriFondiDipendente.Text = FormatNumber(0, 2)
        AltriFondiDatore.Text = FormatNumber(0, 2)
        If IsNt(rst.Fields("Oneri0").Value) = False Then

            AltriFondiDipendente.Text = FormatNumber(rst.Fields("Oneri0").Value, 2)

        End If
        If IsNt(rst.Fields("OneriOng0").Value) = False Then

            AltriFondiDatore.Text = FormatNumber(rst.Fields("OneriOng0").Value, 2)

        End If
        ImponibileInps.Text = FormatNumber(rst.Fields("ImponibileInps").Value, 2)
        ImponibileInail.Text = FormatNumber(rst.Fields("ImponibileInail").Value, 2)

        QuotaInail.Text = "0,00"
        QuotaInps.Text = "0,00"

        ' The share is taken from the displayed totals. Example: 3.27 employee and 10.00
        ' employer give a total shown as 13.27 and a share of 0.2464.
        If IsNt(CDbl(Me.InailTotale.Text)) = False Then QuotaInail.Text = FormatNumber(CDbl(Me.InailDipendente.Text) / CDbl(Me.InailTotale.Text), 4)
        If IsNt(Me.InpsTotale.Text) = False Then QuotaInps.Text = FormatNumber(CDbl(Me.InpsDipendente.Text) / CDbl(Me.InpsTotale.Text), 4)


        ' When a share cannot be computed or is not numeric, it is reset to "0,00".
        If IsNumeric(QuotaInail.Text) = False Then QuotaInail.Text = "0,00"

        If IsNumeric(QuotaInps.Text) = False Then QuotaInps.Text = "0,00"
        AlInps.Text = FormatNumber(0, 2)
        AlInail.Text = FormatNumber(0, 3)
        On Error Resume Next
        ' The rate is total contributions over the taxable base, as a percentage: INPS of 300
        ' employer plus 100 employee on a base of 1000 gives 40.00; INAIL uses three decimals.
        If IsNt(rst.Fields("ImponibileInps").Value) = False Then AlInps.Text = FormatNumber(((rst.Fields("InpsDatore").Value + rst.Fields("InpsDipendente").Value) / rst.Fields("ImponibileInps").Value) * 100, 2)
        If IsNt(rst.Fields("ImponibileInail").Value) = False Then AlInail.Text = FormatNumber(((rst.Fields("InailDatore").Value + rst.Fields("InailDipendente").Value) / rst.Fields("ImponibileInail").Value) * 100, 3)

        ArrPrecedente.Text = FormatNumber(0, 2)
        ArrAttuale.Text = FormatNumber(0, 2)
        If IsNt(rst.Fields("ArrPrecedente").Value) = False Then ArrPrecedente.Text = FormatNumber(rst.Fields("ArrPrecedente").Value, 2)
        If IsNt(rst.Fields("ArrAttuale").Value) = False Then ArrAttuale.Text = FormatNumber(rst.Fields("ArrAttuale").Value, 2)

        ' The record's project replaces the current one when its id is above 10000001 or when no
        ' project is set yet.
        If rst.Fields("idprogetto").Value > 10000001 Or IsNt(C_ProgettoRendiconto) Then

            C_ProgettoRendiconto = rst.Fields("idprogetto").Value

        End If

        If IsNt(C_ProgettoRendiconto) = False Then DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
        C_Valuta = rst.Fields("IdValuta").Value
        Carica_Valuta()


        ' For such projects the competence office is taken from the project and its combo is
        ' highlighted; the admin office gets the same value only if it was empty.
        If C_ProgettoRendiconto > 10000001 Then

            ComboSede.BackColor = ColorTranslator.FromOle(&HC0FFFF)
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            If IsNt(C_SedeCompetenza) = False Then

                If IsNt(C_SedeAmm) And IsNt(C_SedeCompetenza) = False Then

                    C_SedeAmm = C_SedeCompetenza
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

                End If


            End If


        End If

        rst.Close()
        ' Totale_busta runs after the recordset is closed, once all the fields above have been
        ' filled.
        Totale_busta()

    End Sub
End Class
