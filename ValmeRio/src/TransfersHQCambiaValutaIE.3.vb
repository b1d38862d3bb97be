' Form part that prepares the list of headquarters transfers for the current reporting project and
' records a new currency-exchange transfer. Visualizza_G builds SQL text in the shared TblInput,
' ending with a join of TransfersHQ with Progetti and Valute filtered on C_ProgettoRendiconto, and
' fills both currency combo boxes from the selected currency ids. Salva_Scarica appends one
' TransfersHQ row from the form's text boxes and the shared C_ values through the shared rrcd1
' recordset and cn connection. It then gives that row its site-based ID once the row exists.
Partial Class TransfersHQCambiaValutaIE
    Inherits System.Windows.Forms.Form

    Public WithEvents Numerotransazione_S As System.Windows.Forms.TextBox
    Public WithEvents grossbirr As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox

    Private Sub Visualizza_G()

        Cursor = Cursors.WaitCursor

        TblInput = " SELECT "
        TblInput = TblInput & " Sum([importoprelievi]-[importodepositi]) AS [Currency], "
        TblInput = TblInput & " Sum([europrelievi]-[eurodepositi]) AS [Euro],"
        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " where "
        ' DateSerial adds one day and rolls over into the next month, so 31 January gives 1
        ' February; the strict less-than then keeps every movement dated on the Iddate day itself.
        DComodo = DateSerial(Year(CType(Iddate.Text, Date)), Month(CType(Iddate.Text, Date)), Day(CType(Iddate.Text, Date)) + 1)
        TblInput = TblInput & " (P.datatransazione < " & StringaData(DComodo) & " )"
        TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()
        If Not IsNt(C_SedeC) Then TblInput = TblInput & " and P.idsedecompetenza = " & C_SedeC
        TblInput = TblInput & " GROUP BY P.IdProgettorendiconto, "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Id, "
        TblInput = TblInput & " V.Descrizione"
        TblInput = TblInput & " HAVING "
        TblInput = TblInput & " P.IdProgettorendiconto=" & C_ProgettoRendiconto
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " V.Descrizione"

        ' TblInput is rebuilt from scratch here, so the text left for the caller is this transfer
        ' list, sorted by currency and then by date.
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

        ' Each combo shows the description looked up in valute by id, and only when the matching
        ' currency id is set; DataCombo2 takes C_ValutaC and DataCombo1 takes C_ValutaSC.
        If Not IsNt(C_ValutaC) Then DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
        If Not IsNt(C_ValutaSC) Then DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)

        Cursor = Cursors.Default

    End Sub

    Private Sub Salva_Scarica()

        TblInput = "Select * from Transfershq "

        ' ADO cursor type 1 and lock type 2 open a keyset, pessimistically locked recordset, so
        ' AddNew and the later update can write through it.
        rrcd1.Open(TblInput, cn, 1, 2)

        rrcd1.AddNew()

        With rrcd1
            ' From here on a field that fails to take its value stops the save and the error is
            ' passed to the caller.
            On Error GoTo 0
            .Fields("Iddate").Value = Iddate.Text
            ' No transfer charges are recorded, so gross and net transferred both take the
            ' NetTransferred text, and grossbirr and Received both take AmountInCurrency.
            .Fields("grossTransferred").Value = NetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = NetTransferred.Text
            .Fields("grossbirr").Value = AmountInCurrency.Text
            .Fields("bankcharges").Value = 0
            .Fields("Received").Value = AmountInCurrency.Text
            ' The stored rate is rounded to six decimals, e.g. 1.23456789 becomes 1.234568, while
            ' ExchangeRateAltraValuta keeps the text as typed.
            .Fields("ExchangeRate").Value = Math.Round(CDbl(ExchangeRate.Text), 6)
            If Not IsNt(Numerotransazione_S.Text) Then .Fields("numerotransazione").Value = Numerotransazione_S.Text
            .Fields("idprogetto").Value = C_ProgettoRendiconto
            .Fields("IDContoBanca").Value = C_contobanca
            .Fields("IDContoSpese").Value = C_ContoSpese
            .Fields("Valuta").Value = C_ValutaSC
            .Fields("ExchangeRateAltraValuta").Value = ExchangeRate.Text
            .Fields("AmountInCurrency").Value = AmountInCurrency.Text
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = C_ValutaSC
            .Fields("idsede").Value = C_SedeC 'id della sede rivenditrice 
            .Fields("IdSede1").Value = Id_SedeGlobale  'id della sede globale 
            ' The fallback writes into the shared C_SedeAmm, so later code also sees the seller
            ' site, and idorigine below takes the same value.
            If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("idgruppo1").Value = C_idgruppo1
            .Fields("idgruppo2").Value = C_idgruppo2
            .Fields("idgruppo3").Value = C_idgruppo3
            .Fields("IdProgettoAdmin").Value = C_Contatto
            .Fields("idorigine").Value = C_SedeAmm
            .Fields("IdDestinazione").Value = C_SedeAmm1

        End With

        ' The row must be committed before the ID update, because that statement reads the
        ' IdAutonumber the database assigned.
        Cn_rcd1Update(rrcd1)
        Close_rrcd()

        ' Every row of this global site still lacking an ID gets the site times ten million plus
        ' its autonumber, e.g. site 3 and autonumber 42 give 30000042.
        cn.Execute("Update Transfershq set ID = " & Id_SedeGlobale * 10000000 & " + IdAutonumber  where id is null and IdSede1 = " & Id_SedeGlobale)

    End Sub

End Class
