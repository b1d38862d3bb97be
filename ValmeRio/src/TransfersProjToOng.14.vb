' Posts a transfer between two projects as four double-entry rows in the partitadoppia table,
' reading date, description and amounts from the form's controls and from form-level state. The
' first two rows share the number in Numerotransazione_C and are booked to
' C_progetto_Crendiconto_C in currency C_ValutaC. The last two share Numerotransazione_S and are
' booked to C_ProgettoRendiconto in currency C_ValutaSC. In each pair the same euro amount leaves
' one of F_ContoTransfers and F_ContoInvii and enters the other, and the two accounts swap sides
' between the pairs. After the rows are saved, P_AggiornaLoco gets the second transaction number,
' and Close_rrcd runs on both the success and the error path.
Imports System.Data.SqlClient
Imports System.Security.Cryptography

Partial Public Class TransfersProjToOng
    Inherits Form

    ''' <summary>
    ''' Expects both project ids, both currency ids, the sede variables and the text controls to be
    ''' filled before it is called, because every row is built from them.
    ''' </summary>
    Private Sub AggLgg_ProjToOngStorni()

        ' Holds the Numerotransazione_C number for the first pair of rows, then is reassigned from
        ' Numerotransazione_S for the second pair; only the second value reaches P_AggiornaLoco.
        Dim numerotransazione As Double

        ' Nothing is written when both sides name the same project; this exit comes before the
        ' error handler is set.
        If C_progetto_Crendiconto_C = C_ProgettoRendiconto Then
            Exit Sub
        End If
        ' From here on, a failing statement sends execution to the error handler, which shows the
        ' message and closes the recordset.
        On Error GoTo errore_
        ' Only ids above 10000000 get their competence sede from Sede_progetto; for any other id
        ' C_SedeCompetenza_C keeps its earlier value, and that value goes into IdSedeCompetenza of
        ' the first two rows.
        If IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000000 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
        End If

        ' Same lookup for the receiving project; C_SedeC becomes IdSedeCompetenza of the third and
        ' fourth rows.
        If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000000 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
        End If

        ' C_received keeps the net amount as text and is used as the euro amount of the first,
        ' second and fourth rows; the third row reads NetTransferred.Text directly.
        C_received = NetTransferred.Text
        Id_Progetto = C_progetto_Crendiconto_C
        ' Continua cambi
        If Not IsNumeric(ExchangeRate_C.Text) Then
            ' A non-numeric exchange rate ends the method silently before the recordset is opened,
            ' although C_received and Id_Progetto have already been changed; the rates stored on
            ' the rows come from F_TassoRendiconto, not from this control.
            Exit Sub
        End If

        ' CDbl raises on empty or non-numeric text, which sends control to errore_ before any row
        ' is added.
        numerotransazione = CDbl(Numerotransazione_C.Text)

        ' Selects only rows with idtransazione 0; the recordset serves to append the new rows
        ' through AddNew.
        TblOutput = "select * from partitadoppia where idtransazione =0"

        ' A keyset cursor with pessimistic locking gives an updatable recordset, so AddNew and
        ' Update can write through cn.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' First row: money leaves F_ContoTransfers for the sending project, with grossbirr as
        ' local amount and C_received as euro amount, both on the withdrawal side.
        rrcd4.AddNew()
        ' Continua cambi

        rrcd4.Fields("idprogetto").Value = 10000001 ' Progetto Cassa di Nairobi  - Non utilizzato
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoTransfers
        ' IdGruppo is derived from the account through Conto_Collegato, so idconto has to be set
        ' first.
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text

        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("importodepositi").Value = 0

        ' For currency 1001 the local amount stays 0 here and is copied from the euro columns
        ' further down; any other currency takes grossbirr.
        If Not C_ValutaC = 1001 Then
            rrcd4.Fields("importoprelievi").Value = grossbirr.Text
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = C_received

        ' These four checks move a negative amount to the opposite column as a positive value, so
        ' each column ends non-negative. Example: importoprelievi -50 becomes importodepositi 50
        ' and importoprelievi 0. The deposit checks run first, so a value moved onto the
        ' withdrawal side is already positive and is not moved back.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        rrcd4.Fields("IdValuta").Value = C_ValutaC
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = numerotransazione

        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        Id_Progetto = C_progetto_Crendiconto_C

        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C

        ' When C_SedeAmm1 has no value it takes this row's competence sede; the shared variable
        ' keeps it, so the second row and later calls reuse it.
        If IsNt(C_SedeAmm1) Then
            C_SedeAmm1 = rrcd4.Fields("IdSedeCompetenza").Value
        End If

        ' Continua cambi
        On Error GoTo errore_
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1

        On Error GoTo errore_
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For currency 1001 the local columns are overwritten with the euro columns, already
        ' sign-normalised, so both pairs of amounts match; europrelievi 300 gives importoprelievi
        ' 300.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        ' Report-currency amounts are the local amounts times the rate F_TassoRendiconto returns
        ' for the row's currency, report date and project, so IdValuta, DataReport and
        ' idprogettorendiconto must be set before these lines. TassoCambio stores the inverse:
        ' rate 0.5 and importodepositi 200 give Darerendiconto 100 and TassoCambio 2.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' IsoValuta comes from the project's report currency via F_ValutaReport, not from the
        ' row's own IdValuta.
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        ' Update saves this row at once; if a later step fails, the handler does not remove rows
        ' already saved.
        rrcd4.Update()

        ' Second row mirrors the first: same project, currency and transaction number, but a
        ' deposit into F_ContoInvii, with grossbirr and C_received on the deposit side.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001 ' Progetto Cassa di Nairobi  - Non utilizzato
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoInvii
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = C_ValutaC
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True


        If Not C_ValutaC = 1001 Then
            rrcd4.Fields("importodepositi").Value = grossbirr.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = C_received
        rrcd4.Fields("europrelievi").Value = 0

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = numerotransazione

        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        Id_Progetto = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
        ' Reuses C_SedeAmm1 as set for the first row, so both rows of the pair carry the same
        ' IdSedeAmm.
        If IsNt(C_SedeAmm1) Then
            C_SedeAmm1 = rrcd4.Fields("IdSedeCompetenza").Value
        End If

        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
        ' Continua cambi
        On Error GoTo errore_
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Update()
        ' The second pair takes its number from Numerotransazione_S; if that text is not numeric,
        ' CDbl raises after the first two rows are already saved.
        numerotransazione = CDbl(Numerotransazione_S.Text)


        ' Third row: money leaves F_ContoInvii for the receiving project C_ProgettoRendiconto,
        ' with AmountInCurrency as local amount and NetTransferred as euro amount.
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001 ' Progetto Cassa di Nairobi  - Non utilizzato
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoInvii
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text

        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("importodepositi").Value = 0

        ' Tested against C_ValutaSC, the same id written to IdValuta below, so the later copy for
        ' currency 1001 matches this choice.
        If Not C_ValutaSC = 1001 Then
            rrcd4.Fields("importoprelievi").Value = AmountInCurrency.Text
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = NetTransferred.Text

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If


        rrcd4.Fields("IdValuta").Value = C_ValutaSC
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = numerotransazione
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        Id_Progetto = C_ProgettoRendiconto
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        On Error GoTo errore_
        ' The receiving pair uses its own variable C_SedeAmm, falling back to C_SedeC through this
        ' row's IdSedeCompetenza; the value persists in shared state like C_SedeAmm1.
        If IsNt(C_SedeAmm) Then
            C_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value ' Progetto rendiconto
        End If
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm ' Progetto rendiconto
        On Error GoTo errore_
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


        rrcd4.Update()

        ' Fourth row: the matching deposit into F_ContoTransfers for the receiving project,
        ' closing the second pair.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001 ' Progetto Cassa di Nairobi  - Non utilizzato
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoTransfers
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text

        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("IdValuta").Value = C_ValutaSC
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True


        If Not C_ValutaSC = 1001 Then
            rrcd4.Fields("importodepositi").Value = AmountInCurrency.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0

        ' C_received is NetTransferred.Text as read at the start, so this deposit mirrors the
        ' third row's europrelievi.
        rrcd4.Fields("eurodepositi").Value = C_received
        rrcd4.Fields("europrelievi").Value = 0

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If


        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = numerotransazione
        ' idprogettorendiconto must be set before the rate lookups below, which read it back from
        ' the row.
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        Id_Progetto = C_ProgettoRendiconto
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        If IsNt(C_SedeAmm) Then
            C_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value ' Progetto rendiconto
        End If
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm ' Progetto rendiconto
        On Error GoTo errore_
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Update()

        ' After this Close, control falls through into Ed, so Close_rrcd also runs on the success
        ' path.
        rrcd4.Close()

        ' Receives the Numerotransazione_S number, not the first pair's, together with the global
        ' sede id.
        P_AggiornaLoco(numerotransazione, Identificasede.Id_SedeGlobale)

Ed:
        ' Resume Next keeps a failure during cleanup from jumping back into errore_.
        On Error Resume Next
        Call Close_rrcd()
        Exit Sub
errore_:
        ' Shows the error text; Resume Ed then leaves the handler and continues at Ed, where
        ' Close_rrcd runs and the method exits, leaving any row already saved by Update in the
        ' table.
        MsgBox(Err.Description)
        Resume Ed


    End Sub


End Class
