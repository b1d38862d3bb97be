' Posts period-closing entries for projects and computes project balances from the double-entry
' table partitadoppia. Chiudi_SaldoSad finds each project in balance area 1 with no co-financing
' that has entries between the DataInizio and DataChiusura dates. For each one it asks SaldoSad
' for the net euro balance and writes two opposing rows that share one transaction number.
' Calcola_balance computes a separate figure for co-financed projects. Both procedures leave their
' result in the TotaleSpeseEuro field. Every query is built as text in the shared sql variable and
' run on the shared connection cn.
Imports VB = Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Imports System.Management

Partial Class ChiusuraProgettiiBilancio
    Inherits System.Windows.Forms.Form

    Private C_Progetto As Double
    ''' <summary>
    ''' Working total shared by the procedures below: Calcola_balance leaves the co-financing result
    ''' here, and Chiudi_SaldoSad overwrites it with each project's SaldoSad balance before posting.
    ''' </summary>
    Private TotaleSpeseEuro As Decimal
    ''' <summary>
    ''' Within this code it is only set, to False, by Calcola_balance.
    ''' </summary>
    Private chiuso As Boolean


    ''' <summary>
    ''' Returns one project's net euro balance (withdrawals minus deposits) over the DataInizio to
    ''' DataChiusura range. Only accounts of mastro 1 or 4 whose group has an OrdineBilancio entry
    ''' count, and accounts listed in AreaBilOng under area 4 or 5 are left out. Returns 0 for an
    ''' empty id, for 10000001, or when the sum is null.
    ''' </summary>
    Private Function SaldoSad(ByRef C_Progetto As Double) As Double

        SaldoSad = 0
        If IsNothing.IsNt(C_Progetto) Then
            Exit Function
        End If

        ' 10000001 is the value Chiudi_SaldoSad writes into idprogetto on the closing rows; as a
        ' project id here it gives 0.
        If C_Progetto = 10000001 Then
            Exit Function
        End If
        ' A SUM without GROUP BY returns one row even when nothing matches, with a null balance,
        ' which the null check below turns into 0.
        sql = "select sum (Europrelievi-eurodepositi) as balance "
        sql = sql & vbCrLf & "FROM "
        ' The nested join binds OrdineBilancio to gruppicoge first and then attaches the pair to
        ' conti by group, so accounts whose macro group has no OrdineBilancio row are not summed.
        sql = sql & vbCrLf & "        conti INNER JOIN"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        sql = sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        sql = sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & "        INNER JOIN partitadoppia ON conti.IdConto = partitadoppia.IDConto "
        sql = sql & vbCrLf & "        LEFT JOIN progetti ON progetti.id =  partitadoppia.IDprogettorendiconto  "
        sql = sql & vbCrLf & "        LEFT JOIN  AreaBilProgetti "
        sql = sql & vbCrLf & "        ON partitadoppia.idprogettorendiconto = AreaBilProgetti.Idprogetto"
        sql = sql & vbCrLf & "        LEFT JOIN  AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil "
        sql = sql & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        sql = sql & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        sql = sql & vbCrLf & "(partitadoppia.idprogettorendiconto=" & C_Progetto & " )"
        sql = sql & vbCrLf & " and not ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " ABO.idconto = partitadoppia.IdConto"
        sql = sql & vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        sql = sql & vbCrLf & " ))  "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "partitadoppia.DataTransazione between "
        ' Both dates are parsed from the form's text boxes with CDate, so text that is not a date
        ' raises an error before the query runs.
        sql = sql & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " and " & StringaData(CDate(DataChiusura.Text))
        sql = sql & vbCrLf & ")"


        Dim rspeseeuro As New ADODB.Recordset

        rspeseeuro.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rspeseeuro.EOF = False Then
            If IsNothing.IsNt(rspeseeuro.Fields("Balance").Value) = False Then
                SaldoSad = rspeseeuro.Fields("Balance").Value

            End If
        End If
        rspeseeuro.Close()
        rspeseeuro = Nothing

    End Function

    ''' <summary>
    ''' Sets TotaleSpeseEuro to SpeseEuro minus the net proceeds (withdrawals minus deposits) booked
    ''' in the date range for C_Progetto on the proceeds accounts given by the Id_ContoProventi
    ''' functions. Only projects whose AreaBilProgetti.cofin is non-zero count. Example: SpeseEuro
    ''' 1000 and proceeds summing to -300 give 1000 - (-300) = 1300. With no matching row the total
    ''' stays at SpeseEuro.
    ''' </summary>
    Private Sub Calcola_balance(ByVal SpeseEuro As Double, ByVal C_Progetto As Double)
        TotaleSpeseEuro = 0
        If IsNothing.isNt(SpeseEuro) = False Then
            TotaleSpeseEuro = SpeseEuro
        End If


        sql = "SELECT  "
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroPrelievi - partitadoppia.EuroDepositi) AS ProventiEuro"
        sql = sql & vbCrLf & " from partitadoppia inner join AreaBilProgetti on AreaBilProgetti.idprogetto =partitadoppia.idprogettorendiconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " not  (AreaBilProgetti.cofin = 0 or  AreaBilProgetti.cofin is null)"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "partitadoppia.DataTransazione between "
        sql = sql & StringaData(DataInizio.Text)
        sql = sql & vbCrLf & " and "
        sql = sql & StringaData(DataChiusura.Text)
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " and idprogettorendiconto = " & C_Progetto
        sql = sql & vbCrLf & "  and ("
        sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoProventi()
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoProventiDonor()
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoProventiOng()
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoProventiOngValorizzati()
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoProventiTerzi()
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoProventiCParte()
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoProventiCParte()
        sql = sql & vbCrLf & " ) "
        ' Grouping by the single filtered project gives at most one row, so reading only the first
        ' row covers the whole sum.
        sql = sql & vbCrLf & " GROUP BY  "
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto "


        Dim rspeseeuro As New ADODB.Recordset

        rspeseeuro.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rspeseeuro.EOF = False Then
            If IsNothing.isNt(rspeseeuro.Fields("ProventiEuro").Value) = False Then
                TotaleSpeseEuro = TotaleSpeseEuro - rspeseeuro.Fields("ProventiEuro").Value

            End If
        End If
        rspeseeuro.Close()
        chiuso = False
    End Sub

    ''' <summary>
    ''' Posts closing entries for each non-co-financed project in balance area 1 with entries in the
    ''' period. Each project gets two rows dated DataChiusura, with idprogetto 10000001 and the same
    ''' numerotransazione. One row goes to the proceeds account and one to the F_DebitiSad account,
    ''' on opposite sides, so the pair nets to zero.
    ''' </summary>
    Private Sub Chiudi_SaldoSad()
        ' Passed to AggiornaProgressivoPrimaNotaserie before each pair and written as
        ' numerotransazione on both rows.
        Dim contatore As Double

        sql = "SELECT"
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto"
        sql = sql & vbCrLf & " FROM"
        sql = sql & vbCrLf & "     partitadoppia"
        sql = sql & vbCrLf & "         INNER JOIN AreaBilProgetti ON partitadoppia.idprogettorendiconto = AreaBilProgetti.Idprogetto"
        sql = sql & vbCrLf & "         WHERE     (AreaBilProgetti.CoFin = 0 OR AreaBilProgetti.CoFin is NULL)"
        sql = sql & vbCrLf & "         AND (AreaBilProgetti.IdAreaBil = 1)"
        sql = sql & vbCrLf & "         AND (partitadoppia.DataTransazione BETWEEN " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & "                                                 AND"
        sql = sql & vbCrLf & "                                                 " & StringaData(CDate(DataChiusura.Text)) & ")"
        ' GROUP BY yields one row per project, so each project is closed once however many entries
        ' it has.
        sql = sql & vbCrLf & "        GROUP BY  partitadoppia.idprogettorendiconto"


        Dim rsProgetti As New ADODB.Recordset
        ' rr is a second reference to the same recordset object as rsProgetti.
        Dim rr As ADODB.Recordset = rsProgetti

        ' The errore handler resumes at the statement after the failing one, so a failed Open
        ' falls through to the State check, which then exits.
        On Error GoTo errore

        rr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rr.State <> ADODB.ObjectStateEnum.adStateOpen Then Exit Sub
        Do While rr.EOF = False
            ' Any value Calcola_balance left in the shared total is replaced here by this
            ' project's balance.
            TotaleSpeseEuro = SaldoSad(rr.Fields("idprogettorendiconto").Value)
            ' Re-arms the errore handler on each pass, because the On Error Resume Next set
            ' further down stays in force until replaced.
            On Error GoTo errore
            If IsNothing.isNt(TotaleSpeseEuro) Then
                GoTo prossimo
            End If
            ' rrcd4 is opened per project with a filter on idtransazione = 0 and used only to add
            ' the two new rows.
            rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            rrcd4.AddNew()

            AggiornaProgressivoPrimaNotaserie(contatore)

            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = rr.Fields("idprogettorendiconto").Value
            C_SedeCompetenza = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeCompetenza

            rrcd4.Fields("dataTransazione").Value = DataChiusura.Text
            rrcd4.Fields("DataReport").Value = DataChiusura.Text
            rrcd4.Fields("Description").Value = "Risultato esercizio per il progetto"

            rrcd4.Fields("IdValuta").Value = 1001
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = contatore
            ' Example: a balance of 1500 puts 1500 in eurodepositi here and 1500 in europrelievi
            ' on the F_DebitiSad row. A balance of -200 puts 200 in europrelievi here and 200 in
            ' eurodepositi on the second row. A zero balance takes the Else branch and writes both
            ' rows with all amounts 0.
            If TotaleSpeseEuro > 0 Then

                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = TotaleSpeseEuro
                rrcd4.Fields("europrelievi").Value = 0
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = TotaleSpeseEuro * -1
            End If

            rrcd4.Fields("idconto").Value = Id_ContoProventi()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


            ' From here on, errors in the currency fields are skipped line by line instead of
            ' jumping to errore.
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' IdValuta was set to 1001 above, so this branch always runs and the
            ' transaction-currency amounts equal the euro ones.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            ' Multiplying by 0 sets DValuta and AValuta to zero whatever the amounts are.
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            With rrcd4
                ' Report amounts are the transaction amounts times the F_TassoRendiconto rate for
                ' the currency, report date and project, and TassoCambio stores the reciprocal.
                ' Example: a rate of 2 turns a 1500 deposit into Darerendiconto 3000 and
                ' TassoCambio 0.5.
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))


                .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

            End With

            ' Saves the proceeds row before AddNew starts the balancing debt row.
            rrcd4.Update()

            ' The second row repeats the header fields of the first but swaps the sides and books
            ' to the F_DebitiSad account.
            rrcd4.AddNew()

            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = rr.Fields("idprogettorendiconto").Value
            C_SedeCompetenza = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeCompetenza

            rrcd4.Fields("dataTransazione").Value = DataChiusura.Text
            rrcd4.Fields("DataReport").Value = DataChiusura.Text
            rrcd4.Fields("Description").Value = "Spese sostenute per il progetto"

            rrcd4.Fields("IdValuta").Value = 1001
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = contatore
            If TotaleSpeseEuro > 0 Then

                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = TotaleSpeseEuro
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = TotaleSpeseEuro * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            rrcd4.Fields("idconto").Value = F_DebitiSad()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            With rrcd4
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

            End With

            rrcd4.Update()

            ' Closing here lets Open succeed for the next project, since ADO refuses to open a
            ' recordset that is already open.
            rrcd4.Close()

' Projects skipped by the IsNt check jump straight here.
prossimo:
            rr.MoveNext()

        Loop
        rr.Close()
        rr = Nothing
        rsProgetti.Close()
        rrcd4.Close()

        Exit Sub
' Resume Next continues after the failing statement, so errors anywhere in the procedure are
' passed over rather than reported.
errore:
        Resume Next

    End Sub


End Class
