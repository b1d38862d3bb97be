' Fills the account combo boxes of the transfer form, checks whether a transaction has a positive
' net balance on the transfers account, and sets the label captions by language. Carica_Conti_C
' builds three SQL queries in turn in the shared TblInput field. It passes each one to CaricaCB to
' fill DCBanca1, DcSpese and DcTransfer, then restores each previously chosen account through
' CaricaValore. Carica_Conti_C_spese repeats only the DcSpese step. ControllaCambio sums
' PartitaDoppia rows for the current transaction and office, and TraduciFormTransfersInviaPR picks
' captions from Id_LinguaClient.
Partial Class TransfersInviaPR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each block overwrites TblInput, so each query must reach CaricaCB before the next block
    ''' starts building its own string.
    ''' </summary>
    Private Sub Carica_Conti_C()
        IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)
        'carica combo di cash
        ApriDbSede.Stringa = " and not ((ContoReport like '%.0')  or (ContoReport like '%.00'))"

        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto,"
        TblInput = TblInput & " conti.IdProgetto,"
        TblInput = TblInput & " conti.IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem, "
        TblInput = TblInput & " conti.idchiave "
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " where "
        TblInput = TblInput & "( "
        ' The condition from StringaIdGruppoCogeBanca is wrapped in parentheses so the appended
        ' ApriDbSede.Stringa filter applies to all of it, not just to its last OR term.
        TblInput = TblInput & StringaIdGruppoCogeBanca("conti")
        TblInput = TblInput & ") "
        TblInput = TblInput & ApriDbSede.Stringa
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        ' The display column is the concatenated alias, so the combo shows name and report code
        ' while keeping idconto as the key.
        Call CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")

        ' From here to the end of the Sub, any runtime error is skipped silently. A failed lookup
        ' or load leaves the combo text as it was.
        On Error Resume Next
        If IsNt(C_ContoBanca_C) = False Then
            ' The lookup uses the same "NomeConto + ' ' + contoreport" expression as the query, so
            ' the restored text matches an item in the list.
            DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoBanca_C)
        End If

        'carica conto spese 
        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " WHERE  "
        ' The pattern has no wildcards, so Like acts as a whole-string comparison with the
        ' lowercased company name. For that one name, expense accounts are chosen by budget item
        ' prefix 050.030 instead of idmastro 4.
        If LCase(Nome_Azienda) Like "emergency" = False Then
            TblInput = TblInput & " ( conti.idmastro = 4"
        Else
            TblInput = TblInput & " ( gruppicoge.budgetitem like '050.030%'"
        End If

        ' The parenthesis opened above closes at the " ) " step. It groups the base-project rules:
        ' project 10000001, idchiave not ending in ".0" or ".00", and optionally V99 budget items.
        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.idchiave  like '%.0' and not conti.idchiave  like '%.00'"

        ' When V_vellalor is True, the base-project group is narrowed further to budget items
        ' starting with "V99.".
        If V_vellalor = True Then
            TblInput = TblInput & " and gruppicoge.budgetitem like 'V99.%'"
        End If
        TblInput = TblInput & " ) "
        ' A report project above 10000001 adds an OR group outside the first parentheses, so
        ' accounts matching either group are listed. For example, 10000005 adds that project's
        ' accounts whose contoreport does not end in ".0" and whose idmastro is not above 4.
        If IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then
            TblInput = TblInput & " or ("
            TblInput = TblInput & " conti.idprogetto = " & C_progetto_Crendiconto_C
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            TblInput = TblInput & " and not conti.idmastro> 4)"
        End If

        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "


        ' This reloads DcSpese, then the block below restores the saved C_ContoSpese_C account
        ' text.
        Call CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        If IsNt(C_ContoSpese_C) = False Then
            DcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoSpese_C)
        End If

        'carica conto transfers
        ApriDbSede.Stringa = " and not ((ContoReport like '%.0')  or (ContoReport like '%.00'))"

        ' The transfers query returns only the single account given by F_ContoTransfers.
        ' ApriDbSede.Stringa is not appended here, so only the ".0" ending is excluded, not ".00".
        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " conti.IdProgetto,"
        TblInput = TblInput & " conti.IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem, "
        TblInput = TblInput & " conti.idchiave "
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " where "
        TblInput = TblInput & "( "
        TblInput = TblInput & " conti.idconto = " & F_ContoTransfers()
        TblInput = TblInput & ") "
        TblInput = TblInput & " and not contoreport like '%.0'"
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport"

        Call CaricaCB(DcTransfer, TblInput, "NomeConto", "idconto")

        On Error Resume Next

        ' F_ContoTransfers is called again here and in the lookup. The shown text therefore
        ' follows whatever it returns at this moment.
        If IsNt(F_ContoTransfers()) = False Then
            DcTransfer.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", F_ContoTransfers())
        End If
        'carica combo di cash Fine


    End Sub
    ''' <summary>
    ''' This builds the same expense-account query as the middle block of Carica_Conti_C and reloads
    ''' only DcSpese. Any change to the expense filter has to be made in both places to keep them
    ''' alike.
    ''' </summary>
    Private Sub Carica_Conti_C_spese()
        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " WHERE  "

        If LCase(Nome_Azienda) Like "emergency" = False Then
            TblInput = TblInput & " ( conti.idmastro = 4"
        Else
            TblInput = TblInput & " ( gruppicoge.budgetitem like '050.030%'"
        End If

        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.idchiave  like '%.0' and not conti.idchiave  like '%.00'"
        If V_vellalor = True Then
            TblInput = TblInput & " and gruppicoge.budgetitem like 'V99.%'"
        End If
        TblInput = TblInput & " ) "
        If IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then
            TblInput = TblInput & " or "
            TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            TblInput = TblInput & " and  not conti.idmastro>4)"
        End If

        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "


        Call CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
        ' Errors are skipped for the rest of the Sub, so a failed restore leaves DcSpese text
        ' unchanged.
        On Error Resume Next
        If IsNt(C_ContoSpese_C) = False Then
            DcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoSpese_C)
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when deposits minus withdrawals on the transfers account, for this
    ''' transaction number and office, are above zero. For example, 100 deposited and 30 withdrawn
    ''' gives 70, so True; 30 and 100 gives -70, so False. An empty number or office, no rows, or an
    ''' error all leave False.
    ''' </summary>
    Private Function ControllaCambio() As Boolean
        Dim rstCambio As ADODB.Recordset
        Dim NumeroTransazioneValore As Long
        ControllaCambio = False

        If IsNt(Numerotransazione.Text) = True Then
        Else
            If IsNt(C_SedeC) = True Then
            Else
                ' The text is parsed before it goes into the SQL. Input such as "12a" ends the
                ' function with the result still False.
                If Not Long.TryParse(Trim(Numerotransazione.Text), NumeroTransazioneValore) Then
                    Exit Function
                End If

                ' SUM always returns one row. When no rows match, Totale is NULL, which the IsNt
                ' check below turns into a False result.
                sql = "SELECT sum (Eurodepositi-europrelievi) as Totale FROM PartitaDoppia "
                sql = sql & vbCrLf & " WHERE NumeroTransazione = "
                sql = sql & NumeroTransazioneValore
                sql = sql & vbCrLf & " and idsede = "
                sql = sql & C_SedeC
                sql = sql & vbCrLf & " and PartitaDoppia.idconto = " & F_ContoTransfers()

                rstCambio = New ADODB.Recordset

                ' Any error from here on is shown and leaves the result False.
                On Error GoTo ERRORPARTITADOPPIA
                rstCambio.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rstCambio.EOF = False Then
                    ' A NULL total is not compared, so the result stays False.
                    If IsNt(rstCambio.Fields("Totale").Value) = False Then


                        If rstCambio.Fields("Totale").Value > 0 Then
                            ControllaCambio = True
                        End If

                    End If
                End If

                rstCambio.Close()
                rstCambio = Nothing
            End If
        End If
        ' Exiting here keeps the success path from falling into the error handler below.
        Exit Function

ERRORPARTITADOPPIA:
        ' The message is shown and the function returns the False set at the start.
        MsgBox(Err.Description)

    End Function
    ''' <summary>
    ''' Sets the label captions for the language codes EN, ES, PO and FR. Any other code, empty
    ''' included, gets the Case Else captions. With On Error Resume Next, a failing assignment moves
    ''' on to the next label.
    ''' </summary>
    Private Sub TraduciFormTransfersInviaPR()

        On Error Resume Next
        Select Case Id_LinguaClient

            Case "EN"
                Label1.Text = "Date"
                Label10.Text = "Received"
                Label11.Text = "Record no."
                Label12.Text = "Expenses"
                Label13.Text = "From  Account"
                Label14.Text = "Field charged"
                Label15.Text = "Report Date"
                Label18.Text = "Currency"
                Label19.Text = "Rate"
                Label2.Text = "Project"
                Label20.Text = "Account for Transfers"
                Label21.Text = "Transfers Sent between Office"
                Label22.Text = "Office Charged"
                Label3.Text = "Description"
                Label4.Text = "GrossAmount"
                Label5.Text = "Donor"
                Label6.Text = "Local Expenses"
                Label7.Text = "Net €"
                Label8.Text = "Net Amount"

            Case "ES"
                Label1.Text = "Fecha"
                Label10.Text = "Recebido"
                Label11.Text = "Registro N."
                Label12.Text = "Gastos"
                Label13.Text = "Da conta"
                Label14.Text = "Filial cobrada"
                Label15.Text = "Fecha del informe"
                Label18.Text = "Moeda"
                Label19.Text = "Tarifa"
                Label2.Text = "Projeto"
                Label20.Text = "Conta para transferências"
                Label21.Text = "Transferências enviadas entre Ramas"
                Label22.Text = "Rama cobrado"
                Label3.Text = "Descripción"
                Label4.Text = "Valor Bruto"
                Label5.Text = "Donante"
                Label6.Text = "Gastos Locales"
                Label7.Text = "€ netos"
                Label8.Text = "Valor líquido"


            Case "PO"
                Label1.Text = "Data"
                Label10.Text = "Recibió"
                Label11.Text = "Registro Nr."
                Label12.Text = "Despesas"
                Label13.Text = "Da conta"
                Label14.Text = "Oficina cargada"
                Label15.Text = "Data do relatório"
                Label18.Text = "Divisa"
                Label19.Text = "Taxa"
                Label2.Text = "Proyecto"
                Label20.Text = "Cuenta para Transferencias"
                Label21.Text = "Transferencias enviadas entre oficinas"
                Label22.Text = "Oficina cargada"
                Label3.Text = "Descrição"
                Label4.Text = "Cantidad bruta"
                Label5.Text = "Doador"
                Label6.Text = "Despesas Locais"
                Label7.Text = "€ Net"
                Label8.Text = "Importe neto"


            Case "FR"
                Label1.Text = "Date"
                Label10.Text = "Reçu"
                Label11.Text = "Enregistrez Nr."
                Label12.Text = "Dépenses"
                Label13.Text = "Du compte"
                Label14.Text = "Champ chargé"
                Label15.Text = "Date du compte rendu"
                Label18.Text = "Devise"
                Label19.Text = "Taux"
                Label2.Text = "Projet"
                Label20.Text = "Compte pour les transferts"
                Label21.Text = "Transferts envoyés entre bureaux"
                Label22.Text = "Bureau facturé"
                Label3.Text = "Description"
                Label4.Text = "Montant brut"
                Label5.Text = "Donateur"
                Label6.Text = "Dépenses locales"
                Label7.Text = "€ net"
                Label8.Text = "Montant net"


            ' This default set mixes Italian and English captions, and it is used for every
            ' language code not listed above.
            Case Else
                Label1.Text = "Data"
                Label10.Text = "Received"
                Label11.Text = "Record Nr."
                Label12.Text = "Oneri"
                Label13.Text = "Dal Conto"
                Label14.Text = "Field charged"
                Label15.Text = "Data Report"
                Label18.Text = "Valuta"
                Label19.Text = "Tasso"
                Label2.Text = "Progetto"
                Label20.Text = "Conto Invio F.di"
                Label21.Text = "Trasf. Tra le Sedi"
                Label22.Text = "Office Charged"
                Label3.Text = "Description"
                Label4.Text = "Importo Totale"
                Label5.Text = "Donor"
                Label6.Text = "Oneri Locali"
                Label7.Text = "Netto €"
                Label8.Text = "Importo Netto"

        End Select

    End Sub

End Class
