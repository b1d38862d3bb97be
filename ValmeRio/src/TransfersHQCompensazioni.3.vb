' Holds form code that builds queries over posted balances and headquarters transfers for the
' current project, and records a new transfer. Visualizza_G assembles SQL text in the shared
' TblInput, using a cutoff taken from Iddate and filters from the C_ values. It then sets the text
' of both currency combos from the stored ids. Salva_Scarica copies the text boxes and C_ values
' into a new Transfershq row through rrcd1 on cn, then fills in the row's ID with a separate
' UPDATE. On error it drops the pending row, closes the recordset and raises the original error
' again.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports ADODB
Partial Friend Class TransfersHQCompensazioni
    Inherits System.Windows.Forms.Form

    Public WithEvents Numerotransazione_S As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox

    Private Sub Visualizza_G()
        Cursor = System.Windows.Forms.Cursors.Default
        TblInput = " SELECT "
        TblInput = TblInput & " Sum([importoprelievi]-[importodepositi]) AS [Currency], "
        TblInput = TblInput & " Sum([europrelievi]-[eurodepositi]) AS [Euro],"
        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " where "
        ' DateSerial rolls an overflowing day into the next month, so 31/01 becomes 01/02. The
        ' strict "<" below then takes in every transaction of the chosen day, whatever its time.
        DComodo = DateSerial(Year(CDate(Iddate.Text)), Month(CDate(Iddate.Text)), Day(CDate(Iddate.Text)) + 1)
        TblInput = TblInput & " (P.datatransazione < " & StringaData(DComodo) & " )"
        TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()


        ' The office filter is added only when C_SedeC passes the IsNt check; otherwise all
        ' offices count.
        If Not IsNt(C_SedeC) Then TblInput = TblInput & " and P.idsedecompetenza = " & C_SedeC


        ' Totals are per currency. The project is filtered in HAVING, so IdProgettorendiconto must
        ' stay in GROUP BY.
        TblInput = TblInput & " GROUP BY P.IdProgettorendiconto, "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Id, "
        TblInput = TblInput & " V.Descrizione"
        TblInput = TblInput & " HAVING "
        TblInput = TblInput & " P.IdProgettorendiconto=" & C_ProgettoRendiconto

        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " V.Descrizione"

        ' Lists the transfers of the project with its short title and currency name, sorted by
        ' currency and then by date.
        TblInput = "SELECT "
        TblInput = TblInput & " T.ID,"
        TblInput = TblInput & " T.IdDate,"
        TblInput = TblInput & " T.IdProgetto, "
        TblInput = TblInput & " T.ValutaCaricata, "
        TblInput = TblInput & " T.ExchangeRate,  "
        TblInput = TblInput & " T.grossbirr as Received, "
        TblInput = TblInput & " T.Idgruppo2,"
        TblInput = TblInput & " T.Idgruppo3,"
        TblInput = TblInput & " P.ID, "
        TblInput = TblInput & " P.titolobreve,"
        TblInput = TblInput & " V.Id, "
        TblInput = TblInput & " V.Descrizione as Valuta, "
        TblInput = TblInput & " T.NetTransferred as Euro"
        TblInput = TblInput & " FROM "
        TblInput = TblInput & " (TransfersHQ AS T "
        TblInput = TblInput & " INNER JOIN Progetti AS P ON T.IdProgetto = P.ID)"
        TblInput = TblInput & " INNER JOIN Valute AS V ON T.ValutaCaricata = V.Id "
        TblInput = TblInput & " Where"
        TblInput = TblInput & " t.idprogetto = " & C_ProgettoRendiconto

        TblInput = TblInput & " order by t.ValutaCaricata, t.iddate"
        ' Each combo shows the description found in valute for the stored id, and only when that
        ' id passes the IsNt check.
        If Not IsNt(C_ValutaC) Then DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
        If Not IsNt(C_ValutaSC) Then DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Salva_Scarica()
        TblInput = "Select * from Transfershq "
        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd1.AddNew()
        With rrcd1
            ' From here on, any failure abandons the new row and is passed back to Command1_Click,
            ' which shows it and stops the remaining postings.
            On Error GoTo ErroreSalvataggio
            .Fields("Iddate").Value = Iddate.Text
            ' Charges are written as zero, so gross equals net in euros. Likewise Received equals
            ' grossbirr in currency.
            .Fields("grossTransferred").Value = NetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = NetTransferred.Text
            .Fields("grossbirr").Value = AmountInCurrency.Text
            .Fields("bankcharges").Value = 0
            .Fields("Received").Value = AmountInCurrency.Text
            .Fields("ExchangeRate").Value = System.Math.Round(CDbl(ExchangeRate.Text), 6)
            ' When IsNt holds, numerotransazione keeps whatever default the new row has.
            If Not IsNt(Numerotransazione_S.Text) Then .Fields("numerotransazione").Value = Numerotransazione_S.Text
            .Fields("idprogetto").Value = C_ProgettoRendiconto
            .Fields("IDContoBanca").Value = C_contobanca
            .Fields("IDContoSpese").Value = C_ContoSpese
            .Fields("Valuta").Value = C_ValutaSC
            .Fields("ExchangeRateAltraValuta").Value = ExchangeRate.Text
            .Fields("AmountInCurrency").Value = AmountInCurrency.Text
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = C_ValutaSC
            .Fields("idsede").Value = C_SedeC
            .Fields("IdSede1").Value = Id_SedeGlobale

            ' C_SedeAmm is not local, so this fallback to C_SedeC remains set after the call.
            If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("idgruppo1").Value = C_idgruppo1
            .Fields("idgruppo2").Value = C_idgruppo2
            .Fields("idgruppo3").Value = C_idgruppo3
            .Fields("IdProgettoAdmin").Value = C_Contatto

            .Fields("idorigine").Value = C_SedeAmm
            .Fields("IdDestinazione").Value = C_SedeAmm1
        End With
        Cn_rcd1Update(rrcd1)
        Close_rrcd()

        ' Runs after the save because IdAutonumber exists only then. It sets every row of this
        ' office with a null ID, e.g. office 3 and autonumber 42 give 30000042.
        cn.Execute("Update Transfershq set ID = " & Id_SedeGlobale * 10000000.0 & " + IdAutonumber  where id is null and IdSede1 = " & Id_SedeGlobale)
        Exit Sub
ErroreSalvataggio:
        ' The number and description are copied first because the cleanup calls below can reset
        ' Err.
        Dim nErrSalva As Integer = Err.Number
        Dim sErrSalva As String = Err.Description
        ' CancelUpdate is called only while the recordset is open and still editing, so a row that
        ' was already saved is left in place.
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            Close_rrcd()
        End If
        Err.Raise(nErrSalva, , sErrSalva)
    End Sub
End Class
