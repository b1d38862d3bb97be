' Stores yearly average exchange rates on budget and project rows for Excel budget output.
' CaricaTassiPrev first gives every empty or zero rate the value 1 in four tables. It then walks
' the currencies found in PrevisionaleAnno and writes each one's scaled average rate into five
' tables. It shares the module-level recordset rrcd1, connection cn, the sql string and
' Id_Progetto.
Partial Module Per_ExcelBudget
    Dim txtFile As String


    ' Colori
    Dim numero As String ' Stringa di colore numerico RGB e suo codice in formato esadecimali 

    Dim iii As Short
    Dim ii As Short

    Dim ColBudget As Integer
    Dim Rig As Integer
    Public LivelloN As Double
    Dim titolobreve As String
    Dim Passi, Passo_attuale As Decimal

    ''' <summary>
    ''' The routine uses AnnoPrev only as a value, although it is passed ByRef. Only currencies with
    ''' id above 1001 that occur in PrevisionaleAnno are processed. Rows in other currencies keep
    ''' whatever rate the first four updates left them.
    ''' </summary>
    Private Sub CaricaTassiPrev(ByRef AnnoPrev As Integer)
        On Error GoTo errore
        ' These updates run before the loop. Any row the loop does not reach, such as one for
        ' another year or currency, is left with rate 1 instead of null or 0.
        sql = "update PrevisionaleAnno set tasso = 1 where tasso is null or tasso =0"
        EseguiSqlComm(sql)
        sql = "update Proventipartners set tasso = 1 where tasso is null or tasso =0"
        EseguiSqlComm(sql)
        sql = "update ProgettiTransfers set tasso = 1 where tasso is null or tasso =0"
        EseguiSqlComm(sql)
        sql = "update ProgettiDettaglioRecuperi set tasso = 1 where tasso is null or tasso =0"
        EseguiSqlComm(sql)

        Dim ValutaIso As String
        Dim Cambio As Double
        Dim CambioArrotondato As Long
        ' This opens rrcd1 on the shared connection, so the recordset must be closed when the
        ' routine is entered.
        rrcd1.Open("select id from valute where id > 1001 and exists (select idValuta from previsionaleanno where idValuta=valute.id)", cn, 3, 2)
        While Not rrcd1.EOF
            ValutaIso = F_ValutaIso(rrcd1!Id)
            Cambio = F_CambioMedioInforEuro(AnnoPrev, ValutaIso)
            ' The rate is scaled to millionths and truncated, so 1.2345678 becomes 1234567. The
            ' scaled value is held in a Long.
            CambioArrotondato = Int(Cambio * 1000000)


            ' A default rate of 1 or 0 makes the loop retry with the prior year's average.
            If CambioArrotondato = 1000000 Or CambioArrotondato = 0 Then
                'provo a prendere l'anno precedente
                CambioArrotondato = Int(F_CambioMedioInforEuro(AnnoPrev - 1, ValutaIso) * 1000000)
            End If
            ' Each table gets two updates. The first writes the rate as a whole number, so the SQL
            ' text holds a Long with no decimal separator. The second divides it by 1000000. For
            ' example, 1234567 becomes 1.234567. If the prior year also yields 0, the rate stays
            ' 0.
            sql = "update previsionaleanno set tasso = " & CambioArrotondato & "  where anno = " & AnnoPrev & " and idValuta = " & rrcd1.Fields("id").Value
            ' When Id_Progetto is set, the update is limited to that proposal. Otherwise every
            ' proposal of that year and currency is changed.
            If IsNt(Id_Progetto) = False Then sql = sql & vbCrLf & " and idproposta = " & Id_Progetto
            EseguiSqlComm(sql)
            '18/11/2012
            sql = "update previsionaleanno set tasso =  Tasso /1000000  where anno = " & AnnoPrev & " and idValuta = " & rrcd1.Fields("id").Value
            If IsNt(Id_Progetto) = False Then sql = sql & vbCrLf & " and idproposta = " & Id_Progetto
            EseguiSqlComm(sql)

            ' This table has no project filter. Every row with this year and currency is updated
            ' even when Id_Progetto is set.
            sql = "update ProgettiDettaglioRecuperi set tasso = " & CambioArrotondato & "  where anno = " & AnnoPrev & " and idValuta = " & rrcd1.Fields("id").Value
            EseguiSqlComm(sql)
            '18/11/2012
            sql = "update ProgettiDettaglioRecuperi set tasso =  Tasso /1000000  where anno = " & AnnoPrev & " and idValuta = " & rrcd1.Fields("id").Value
            EseguiSqlComm(sql)

            ' ProventiPartners, ProgettiTransfers and personale are filtered on idprogetto rather
            ' than idproposta.
            sql = "update ProventiPartners set tasso = " & CambioArrotondato & " where anno = " & AnnoPrev & " and idValuta = " & rrcd1.Fields("id").Value
            If IsNt(Id_Progetto) = False Then sql = sql & vbCrLf & " and idprogetto = " & Id_Progetto
            EseguiSqlComm(sql)

            '18/11/2012
            sql = "update ProventiPartners set tasso = Tasso  /1000000 where anno = " & AnnoPrev & " and idValuta = " & rrcd1.Fields("id").Value
            If IsNt(Id_Progetto) = False Then sql = sql & vbCrLf & " and idprogetto = " & Id_Progetto
            EseguiSqlComm(sql)

            sql = "update ProgettiTransfers set tasso = " & CambioArrotondato & " where anno = " & AnnoPrev & " and idValuta = " & rrcd1.Fields("id").Value
            If IsNt(Id_Progetto) = False Then sql = sql & vbCrLf & " and idprogetto = " & Id_Progetto
            EseguiSqlComm(sql)
            '18/11/2012
            sql = "update ProgettiTransfers set tasso = Tasso  /1000000 where anno = " & AnnoPrev & " and idValuta = " & rrcd1.Fields("id").Value
            If IsNt(Id_Progetto) = False Then sql = sql & vbCrLf & " and idprogetto = " & Id_Progetto
            EseguiSqlComm(sql)

            ' PERSONALE
            sql = "update personale set tasso = " & CambioArrotondato & " where anno = " & AnnoPrev & " and idValuta = " & rrcd1.Fields("id").Value
            If IsNt(Id_Progetto) = False Then sql = sql & vbCrLf & " and idprogetto = " & Id_Progetto
            EseguiSqlComm(sql)
            '18/11/2012
            sql = "update personale set tasso = Tasso  /1000000 where anno = " & AnnoPrev & " and idValuta = " & rrcd1.Fields("id").Value
            If IsNt(Id_Progetto) = False Then sql = sql & vbCrLf & " and idprogetto = " & Id_Progetto
            EseguiSqlComm(sql)

            rrcd1.MoveNext()
        End While
        rrcd1.Close()
        ' A fresh recordset is assigned so the next user of rrcd1 can call Open again.
        rrcd1 = New ADODB.Recordset
        Exit Sub
errore:
        ' With On Error, any failure skips all remaining updates. Updates already run are kept.
        MsgBox(Err.Description)
        ' After showing the error, the recordset is closed and the routine stops.
        If rrcd1 IsNot Nothing AndAlso rrcd1.State <> 0 Then rrcd1.Close()
        rrcd1 = New ADODB.Recordset
    End Sub

    ''' <summary>
    ''' Public sizing arrays for levels, columns and rows. The shown code does not read them.
    ''' </summary>
    Public arrayLivelli(3) As Integer
    Public arrayColonne(20) As Integer
    Public arrayRighe(100) As Integer
    Public arrayRigheA(100) As Integer
    Public arrayRigheB(100) As Integer
    Public arrayRigheC(100) As Integer
    Public arrayRigheD(100) As Integer
    Public Residuo As Decimal
    Public veroD As Boolean
End Module
