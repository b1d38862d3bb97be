' Posts up to five contribution amounts typed on the form to the PartitaDoppia table, each as a
' pair of ledger rows carrying the same amount in opposite columns. Aggiorna_Lgg first obtains a
' progressive number, then opens the form-level ADODB recordset rrcd4 on the shared connection Cn.
' For every contribution text box that IsNt does not flag, it appends a "Dare" row and an "Avere"
' row. Each row takes its accounts, contacts, project, sites, currency, badge and description from
' form-level C_ fields, which must be set before the call, and its dates from Data.Text. After all
' pairs are written, the recordset is closed and replaced, P_AggiornaLoco receives the same
' number, and a message box shows it.
Imports ADODB
Partial Class I_Contratto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs five independent sections: Ef, ONG, OngV, CP and AL. Any subset of them may run, and
    ''' every section that runs writes exactly two rows with AddNew and Update. The rows differ only
    ''' in account, contact, badge source and which column gets the amount. The remaining fields
    ''' follow one fixed pattern, so a change to that pattern has to be repeated in all ten row
    ''' blocks.
    ''' </summary>
    Private Sub Aggiorna_Lgg()

        ' Declared as Double and starts at 0. Its value is written into numerotransazione of every
        ' row, passed to P_AggiornaLoco and shown in the final message, so all rows of one call
        ' share it.
        Dim nRec As Double

        ' With Resume Next, any failing statement is skipped and execution goes on with the next
        ' line. This covers a failed Open, a text amount ADO cannot convert, a failed lookup or a
        ' rejected Update. The routine therefore always reaches the close, P_AggiornaLoco and the
        ' message, and rows already updated stay written.
        On Error Resume Next

        ' Called before any row is built, so whatever value nRec holds after this call is the one
        ' stamped on every row and reported at the end.
        Call AggiornaProgressivoPrimaNota(nRec)

        ' The query text is stored in the shared ModuliUniversali.TblOutput and read back as
        ' TblOutput on the next line. The idtransazione = 0 filter limits which existing rows are
        ' loaded. The recordset is only used here to append new rows.
        ModuliUniversali.TblOutput = "select * from PartitaDoppia where idtransazione =0"

        ' A keyset cursor with pessimistic locking makes the recordset updatable, so AddNew/Update
        ' can insert through it. ADO will not open a recordset that is already open, which is why
        ' rrcd4 is closed and replaced at the end of the routine.
        rrcd4.Open(TblOutput, Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' C_Sede is derived once from the project C_Progetto. It is reused as idsedecompetenza on
        ' every row, so it must be computed before the first AddNew.
        C_Sede = Funzioni.Sede_progetto(C_Progetto)


        'Contratto 
        'Contributi
        'Ef
        If Not IsNt(ContributoEf.Text) = True Then

            'Dare
            rrcd4.AddNew()

            ' Data.Text is assigned as a string to dataTransazione, dataFattura and DataReport,
            ' and ADO converts it to each field's type. The same text also goes through CDate for
            ' the exchange lookup, so it has to be a valid date string.
            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = Data.Text
            rrcd4.Fields("Description").Value = C_descrizione
            rrcd4.Fields("Ref_Nr").Value = ""

            ' Reset to 0 so that a row carries a contact only when the registry branch below
            ' assigns one.
            rrcd4.Fields("idContatto").Value = 0

            'Conto Come Fornitore 
            If F_Anagrafica(C_ContoDd) = True Then
                ' When F_Anagrafica returns True for C_ContoDd, the row is booked to contact
                ' C_ContattoD instead. idconto is then whatever F_IdContoContatti returns for that
                ' contact, not C_ContoDd itself.
                rrcd4.Fields("idContatto").Value = C_ContattoD
                rrcd4.Fields("idconto").Value = F_IdContoContatti(rrcd4.Fields("idContatto").Value)
            Else
                rrcd4.Fields("idconto").Value = C_ContoDd
            End If

            ' IdGruppo and idprogetto are looked up from the final idconto, so these lines must
            ' stay after the account choice. Placed earlier, they would take the group and project
            ' of C_ContoDd instead of the contact's account.
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = Data.Text
            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            ' When C_Valuta equals 1001, the typed amount goes unchanged into both the importo and
            ' euro columns. Otherwise only the importo column takes the text, and the euro column
            ' is computed by F_CambioInforEuro.
            If C_Valuta = 1001 Then
                rrcd4.Fields("importodepositi").Value = ContributoEf.Text
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = ContributoEf.Text
                rrcd4.Fields("europrelievi").Value = 0
            Else
                rrcd4.Fields("importodepositi").Value = ContributoEf.Text
                rrcd4.Fields("importoprelievi").Value = 0

                ' The conversion reads importodepositi back from the field, so it receives the
                ' amount after ADO has converted the text. It also gets CDate of Data.Text and the
                ' trimmed DataCombo3 text.
                rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), CDate(Data.Text), Trim(DataCombo3.Text))
                rrcd4.Fields("europrelievi").Value = 0

            End If

            ' Four checks move any negative value to the opposite column as a positive one.
            ' Example: text "-100", C_Valuta not 1001, and suppose the conversion returns -80.
            ' Check two turns eurodepositi -80 into europrelievi 80 with eurodepositi 0. Check
            ' four turns importodepositi -100 into importoprelievi 100 with importodepositi 0. A
            ' negative Dare entry thus ends up on the withdrawal side.
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            ' Order matters within each pair. A negative europrelievi is first copied to
            ' eurodepositi as a positive number, so this second check cannot fire again on the
            ' same value. Each pair ends with one nonnegative value and one zero.
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            ' The importo pair is normalised separately from the euro pair, using the same
            ' two-step order. Each column pair therefore flips on its own sign, whatever the other
            ' pair holds.
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            rrcd4.Fields("DataReport").Value = Data.Text

            ' idProgettoRendiconto always takes C_Progetto directly, unlike idprogetto above,
            ' which follows the account through Progetto_Collegato. The two project fields can
            ' therefore differ on the same row.
            rrcd4.Fields("idProgettoRendiconto").Value = C_Progetto
            ' The three site fields come from different sources: idsedeamm from C_SedeAmm, idsede
            ' from Id_SedeGlobale, and idsedecompetenza from the project-derived C_Sede.
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            ' The shared nRec ties this row to its Avere partner and to the rows of every other
            ' section written in the same call.
            rrcd4.Fields("numerotransazione").Value = nRec
            ' The stored IdValuta, not C_Valuta, is what the 1001 check below reads back.
            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            ' Badge is filled only when F_UsaBadge returns True for the final account, otherwise
            ' the field keeps the new row's default. The Ef and ONG rows use the form-level
            ' N_Badge.
            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            ' For IdValuta 1001, the importo columns are overwritten with the normalised euro
            ' columns. In that currency both column pairs then hold the same values, whatever the
            ' checks above did.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            ' Writes the Dare row. The Avere row that follows is a separate record stamped with
            ' the same numerotransazione.
            rrcd4.Update()

            'Avere
            rrcd4.AddNew()

            ' The Avere row mirrors the Dare row field by field, except that it books C_ContoAd
            ' and places the amount in the prelievi columns.
            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = Data.Text
            rrcd4.Fields("Description").Value = C_descrizione

            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idContatto").Value = 0

            rrcd4.Fields("idconto").Value = C_ContoAd

            'Conto Come Fornitore 
            If F_Anagrafica(C_ContoAd) = True Then
                ' Uses C_ContattoD, the same contact as the Dare side. When both accounts resolve
                ' through the registry, both rows point at that contact's account.
                rrcd4.Fields("idContatto").Value = C_ContattoD
                rrcd4.Fields("idconto").Value = F_IdContoContatti(rrcd4.Fields("idContatto").Value)
            Else
                rrcd4.Fields("idconto").Value = C_ContoAd
            End If

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = Data.Text

            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            ' The amount goes into prelievi, the opposite of the Dare row. Example: for "250" with
            ' C_Valuta 1001, Dare holds importodepositi 250 and Avere importoprelievi 250, so the
            ' pair balances.
            If C_Valuta = 1001 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = ContributoEf.Text
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = ContributoEf.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = ContributoEf.Text

                rrcd4.Fields("eurodepositi").Value = 0
                ' F_CambioInforEuro is called again here, with the same amount, date and
                ' DataCombo3 text as on the Dare row, rather than copying the Dare result.
                rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), CDate(Data.Text), Trim(DataCombo3.Text))

            End If

            ' Normalisation works as on the Dare row. A negative Ef amount therefore leaves Avere
            ' in depositi and Dare in prelievi, so the two rows still sit in opposite columns.
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            rrcd4.Fields("DataReport").Value = Data.Text

            rrcd4.Fields("idProgettoRendiconto").Value = C_Progetto
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            rrcd4.Fields("numerotransazione").Value = nRec
            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            ' Same N_Badge rule as the Dare row, tested against this row's own resolved account.
            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            ' Writes the Avere row, completing the Ef pair.
            rrcd4.Update()

        End If


        'OngProprie
        If Not IsNt(ContributoONG.Text) = True Then

            'Dare
            rrcd4.AddNew()

            ' Runs only when IsNt does not flag ContributoONG.Text, independently of the Ef
            ' section. Both sections append to the same open recordset under the same nRec.
            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = Data.Text
            rrcd4.Fields("Description").Value = C_descrizione
            rrcd4.Fields("Ref_Nr").Value = ""

            rrcd4.Fields("idContatto").Value = 0

            ' No registry lookup is done here: idconto is C_ContoAO as given and idContatto stays
            ' 0. Unlike Ef, the ONG Dare row puts the amount in prelievi, and its Avere row on
            ' C_ContoDO puts it in depositi.
            rrcd4.Fields("idconto").Value = C_ContoAO

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = Data.Text
            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            ' Prelievi columns take the amount. In the non-1001 branch, europrelievi is converted
            ' from the stored importoprelievi.
            If C_Valuta = 1001 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = ContributoONG.Text
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = ContributoONG.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = ContributoONG.Text

                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), CDate(Data.Text), Trim(DataCombo3.Text))

            End If

            ' Same sign checks as in the Ef rows. A negative ONG amount moves this row's values
            ' into the depositi columns.
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            rrcd4.Fields("DataReport").Value = Data.Text

            rrcd4.Fields("idProgettoRendiconto").Value = C_Progetto
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            rrcd4.Fields("numerotransazione").Value = nRec
            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            ' The ONG rows take the form-level N_Badge, as the Ef rows do.
            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            ' Writes the ONG Dare row.
            rrcd4.Update()

            'Avere
            rrcd4.AddNew()

            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = Data.Text
            rrcd4.Fields("Description").Value = C_descrizione

            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idContatto").Value = 0
            ' The Avere side books C_ContoDO directly, again with no contact.
            rrcd4.Fields("idconto").Value = C_ContoDO

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = Data.Text
            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            ' Depositi columns take the amount, the opposite of the ONG Dare row, so the pair
            ' balances.
            If C_Valuta = 1001 Then
                rrcd4.Fields("importodepositi").Value = ContributoONG.Text
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = ContributoONG.Text
                rrcd4.Fields("europrelievi").Value = 0
            Else
                rrcd4.Fields("importodepositi").Value = ContributoONG.Text
                rrcd4.Fields("importoprelievi").Value = 0

                rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), CDate(Data.Text), Trim(DataCombo3.Text))
                rrcd4.Fields("europrelievi").Value = 0

            End If

            ' Normalisation is the same as above. The 1001 copy further down still runs after it.
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            rrcd4.Fields("DataReport").Value = Data.Text

            rrcd4.Fields("idProgettoRendiconto").Value = C_Progetto
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            rrcd4.Fields("numerotransazione").Value = nRec
            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                ' N_Badge, applied only if F_UsaBadge accepts C_ContoDO.
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            ' Writes the ONG Avere row.
            rrcd4.Update()

        End If


        'OngVare
        If Not IsNt(ContributoOngV.Text) = True Then

            'Dare
            rrcd4.AddNew()

            ' The OngV section follows the ONG layout exactly: fixed accounts, no contact, and the
            ' amount in prelievi on the Dare row. Its amount comes from ContributoOngV.Text.
            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = Data.Text
            rrcd4.Fields("Description").Value = C_descrizione
            rrcd4.Fields("Ref_Nr").Value = ""

            rrcd4.Fields("idContatto").Value = 0

            ' C_ContoAOv is stored as given, so IdGruppo and idprogetto come from that account.
            rrcd4.Fields("idconto").Value = C_ContoAOv

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = Data.Text
            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            ' Prelievi carry the OngV amount. Conversion is only done when C_Valuta is not 1001.
            If C_Valuta = 1001 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = ContributoOngV.Text
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = ContributoOngV.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = ContributoOngV.Text

                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), CDate(Data.Text), Trim(DataCombo3.Text))

            End If

            ' Sign checks as elsewhere: each column pair flips independently when negative.
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            rrcd4.Fields("DataReport").Value = Data.Text

            rrcd4.Fields("idProgettoRendiconto").Value = C_Progetto
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            rrcd4.Fields("numerotransazione").Value = nRec
            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                ' The OngV rows use N_Badge, not a contact-specific badge.
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            ' Writes the OngV Dare row.
            rrcd4.Update()

            'Avere
            rrcd4.AddNew()

            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = Data.Text
            rrcd4.Fields("Description").Value = C_descrizione

            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idContatto").Value = 0
            ' The Avere side books C_ContoDOv directly.
            rrcd4.Fields("idconto").Value = C_ContoDOv

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = Data.Text
            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            ' Depositi carry the amount, mirroring the OngV Dare row.
            If C_Valuta = 1001 Then
                rrcd4.Fields("importodepositi").Value = ContributoOngV.Text
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = ContributoOngV.Text
                rrcd4.Fields("europrelievi").Value = 0
            Else
                rrcd4.Fields("importodepositi").Value = ContributoOngV.Text
                rrcd4.Fields("importoprelievi").Value = 0

                rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), CDate(Data.Text), Trim(DataCombo3.Text))
                rrcd4.Fields("europrelievi").Value = 0

            End If

            ' Same normalisation sequence as above.
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            rrcd4.Fields("DataReport").Value = Data.Text

            rrcd4.Fields("idProgettoRendiconto").Value = C_Progetto
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            rrcd4.Fields("numerotransazione").Value = nRec
            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            ' Writes the OngV Avere row.
            rrcd4.Update()

        End If


        'CP
        If Not IsNt(ContributoCP.Text) = True Then

            'Dare
            rrcd4.AddNew()

            ' The CP section resolves its accounts through the registry like Ef, but with contact
            ' C_ContattoP. Its Dare row puts the amount in prelievi.
            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = Data.Text
            rrcd4.Fields("Description").Value = C_descrizione
            rrcd4.Fields("Ref_Nr").Value = ""

            rrcd4.Fields("idContatto").Value = 0

            If F_Anagrafica(C_ContoACp) = True Then
                ' When F_Anagrafica accepts C_ContoACp, the row is booked to C_ContattoP and to
                ' the account F_IdContoContatti returns for it.
                rrcd4.Fields("idContatto").Value = C_ContattoP
                rrcd4.Fields("idconto").Value = F_IdContoContatti(rrcd4.Fields("idContatto").Value)
            Else
                rrcd4.Fields("idconto").Value = C_ContoACp
            End If

            ' Looked up after the account choice, so group and project follow the contact's
            ' account when one was resolved.
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = Data.Text
            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            ' Prelievi take the CP amount, with the same 1001 and conversion split as the other
            ' sections.
            If C_Valuta = 1001 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = ContributoCP.Text
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = ContributoCP.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = ContributoCP.Text

                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), CDate(Data.Text), Trim(DataCombo3.Text))

            End If

            ' Same four sign checks as the Ef rows.
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            rrcd4.Fields("DataReport").Value = Data.Text

            rrcd4.Fields("idProgettoRendiconto").Value = C_Progetto
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            rrcd4.Fields("numerotransazione").Value = nRec
            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then

                ' Unlike the Ef and ONG rows, the badge comes from F_Badge for contact
                ' C_ContattoP, not from N_Badge.
                rrcd4.Fields("Badge").Value = F_Badge(C_ContattoP)

            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If
            ' Writes the CP Dare row.
            rrcd4.Update()

            'Avere
            rrcd4.AddNew()

            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = Data.Text
            rrcd4.Fields("Description").Value = C_descrizione

            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idconto").Value = C_ContoDCp

            'Conto Come Fornitore 
            If F_Anagrafica(C_ContoDCp) = True Then
                ' The Avere side uses C_ContattoP as well, so both CP rows resolve against the
                ' same contact.
                rrcd4.Fields("idContatto").Value = C_ContattoP
                rrcd4.Fields("idconto").Value = F_IdContoContatti(rrcd4.Fields("idContatto").Value)
            Else
                rrcd4.Fields("idconto").Value = C_ContoDCp
            End If

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = Data.Text
            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            ' Depositi take the CP amount, balancing the Dare row's prelievi.
            If C_Valuta = 1001 Then
                rrcd4.Fields("importodepositi").Value = ContributoCP.Text
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = ContributoCP.Text
                rrcd4.Fields("europrelievi").Value = 0
            Else
                rrcd4.Fields("importodepositi").Value = ContributoCP.Text
                rrcd4.Fields("importoprelievi").Value = 0

                rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), CDate(Data.Text), Trim(DataCombo3.Text))
                rrcd4.Fields("europrelievi").Value = 0

            End If

            ' Sign normalisation is unchanged from the other rows.
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            rrcd4.Fields("DataReport").Value = Data.Text

            rrcd4.Fields("idProgettoRendiconto").Value = C_Progetto
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            rrcd4.Fields("numerotransazione").Value = nRec
            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then

                ' F_Badge of C_ContattoP, written only if F_UsaBadge accepts the resolved account.
                rrcd4.Fields("Badge").Value = F_Badge(C_ContattoP)

            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            ' Writes the CP Avere row.
            rrcd4.Update()

        End If


        'ADVICE LEGALE
        If Not IsNt(ContributoAL.Text) = True Then

            'Dare
            rrcd4.AddNew()

            ' The AL section repeats the CP pattern with accounts C_ContoAA and C_ContoDA and
            ' contact C_ContattoA. The Dare row takes prelievi and the Avere row takes depositi.
            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = Data.Text
            rrcd4.Fields("Description").Value = C_descrizione
            rrcd4.Fields("Ref_Nr").Value = ""

            rrcd4.Fields("idContatto").Value = 0

            If F_Anagrafica(C_ContoAA) = True Then
                ' When C_ContoAA is a registry account, the row is booked to C_ContattoA and to
                ' the account looked up for that contact.
                rrcd4.Fields("idContatto").Value = C_ContattoA
                rrcd4.Fields("idconto").Value = F_IdContoContatti(rrcd4.Fields("idContatto").Value)
            Else
                rrcd4.Fields("idconto").Value = C_ContoAA
            End If

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = Data.Text
            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            ' Prelievi take ContributoAL.Text, converted through F_CambioInforEuro when C_Valuta
            ' is not 1001.
            If C_Valuta = 1001 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = ContributoAL.Text
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = ContributoAL.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = ContributoAL.Text

                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), CDate(Data.Text), Trim(DataCombo3.Text))

            End If

            ' Same sign checks as every other row.
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            rrcd4.Fields("DataReport").Value = Data.Text

            rrcd4.Fields("idProgettoRendiconto").Value = C_Progetto
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            rrcd4.Fields("numerotransazione").Value = nRec
            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                ' The badge comes from F_Badge for C_ContattoA.
                rrcd4.Fields("Badge").Value = F_Badge(C_ContattoA)
            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            ' Writes the AL Dare row.
            rrcd4.Update()

            'Avere
            rrcd4.AddNew()

            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = Data.Text
            rrcd4.Fields("Description").Value = C_descrizione

            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idconto").Value = C_ContoDA

            If F_Anagrafica(C_ContoDA) = True Then
                ' Same contact C_ContattoA as the Dare side when C_ContoDA is a registry account.
                rrcd4.Fields("idContatto").Value = C_ContattoA
                rrcd4.Fields("idconto").Value = F_IdContoContatti(rrcd4.Fields("idContatto").Value)
            Else
                rrcd4.Fields("idconto").Value = C_ContoDA
            End If

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = Data.Text
            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            ' Depositi take the AL amount, so the AL pair balances.
            If C_Valuta = 1001 Then
                rrcd4.Fields("importodepositi").Value = ContributoAL.Text
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = ContributoAL.Text
                rrcd4.Fields("europrelievi").Value = 0
            Else
                rrcd4.Fields("importodepositi").Value = ContributoAL.Text
                rrcd4.Fields("importoprelievi").Value = 0

                rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), CDate(Data.Text), Trim(DataCombo3.Text))
                rrcd4.Fields("europrelievi").Value = 0

            End If

            ' Normalisation is unchanged. The 1001 copy below runs after it.
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            rrcd4.Fields("DataReport").Value = Data.Text

            rrcd4.Fields("idProgettoRendiconto").Value = C_Progetto
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("idsedecompetenza").Value = C_Sede

            rrcd4.Fields("numerotransazione").Value = nRec
            rrcd4.Fields("IdValuta").Value = C_Valuta

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then

                ' F_Badge of C_ContattoA, only when F_UsaBadge accepts the resolved account.
                rrcd4.Fields("Badge").Value = F_Badge(C_ContattoA)

            End If

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            ' Writes the AL Avere row, the last row this routine can append.
            rrcd4.Update()

        End If

        ' Closing the recordset and replacing it with a new unopened Recordset leaves rrcd4 ready
        ' for the next Open, which requires a closed recordset.
        rrcd4.Close()
        rrcd4 = New Recordset

        ' Runs after every section, even when none of them wrote a row. It receives the same nRec
        ' stamped on the rows and the global site Id_SedeGlobale.
        Call P_AggiornaLoco(nRec, Id_SedeGlobale)

        ' Shows S_InfoRcdNr() followed by nRec. The message appears whether or not any rows were
        ' written.
        MsgBox(S_InfoRcdNr() & nRec, MsgBoxStyle.Information)

    End Sub

End Class
