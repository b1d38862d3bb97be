' Builds two scratch SQL tables of per-project transfer balances for a closing, covering
' transactions from Id_DataEsercizio to the date typed in DataFine. CaricaChiusureNewC_Trasf
' recreates the first table: it stores sent amounts from the account given by F_ContoInvii and
' received amounts from F_ContoTransfers, removes empty rows and flags some projects in Spunta.
' CaricaChiusuraDareFondi builds the second table, split by project, currency and offices, and
' copies Spunta from the first table, so it must run after it. Both methods build their statements
' in the shared sql variable and run them on cn.
#Region "Imports"


#End Region

Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form
#Region "Dichiarazioni"


#End Region
#Region "Creazione Saldi C_Trasf"
    Private Sub CaricaChiusureNewC_Trasf()


        ' Stops before anything is dropped when DataFine is not a valid date or IsNt flags it.
        If IsDate(DataFine.Text) = False Then Exit Sub

        If IsNt(DataFine.Text) Then Exit Sub


        Cursor = Cursors.AppStarting

        '  Eliminazione tabella C_Trasf
        On Error Resume Next
        sql = "DROP TABLE [" & NomeTabellaC_Trasf & "] "
        EseguiSqlComm(sql)

        On Error GoTo Errore_
        sql = "CREATE TABLE [" & NomeTabellaC_Trasf & "] ("
        sql = sql & vbCrLf & "  [ID] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & vbCrLf & "  [Inviato] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [Ricevuto] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
        sql = sql & vbCrLf & "  [Spunta] [Bit] not NULL default '0' "
        sql = sql + vbCrLf & ") "

        EseguiSqlComm(sql)

        ' Inviato is the euro balance on the sending account, for example deposits 500 minus
        ' withdrawals 200 gives 300, while Ricevuto and Spunta start at 0.
        sql = "INSERT INTO  " & NomeTabellaC_Trasf & "("
        sql = sql + vbCrLf & "  IdProgetto"
        sql = sql + vbCrLf & " ,  Inviato"
        sql = sql + vbCrLf & "  , Ricevuto"
        sql = sql + vbCrLf & "  , Spunta"
        sql = sql + vbCrLf & ") "
        sql = sql + vbCrLf & " SELECT"
        sql = sql + vbCrLf & " p.IdProgettorendiconto"
        sql = sql + vbCrLf & ",  SUM(p.EuroDepositi - p.EuroPrelievi) AS [SaldoEuro]"
        sql = sql + vbCrLf & ",  0"
        sql = sql + vbCrLf & ",  0"
        sql = sql + vbCrLf & " from partitadoppia P inner join conti on conti.idconto = P.idconto "
        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & " datatransazione between " & StringaData(Id_DataEsercizio)
        sql = sql + vbCrLf & " and " & StringaData(CDate(DataFine.Text))

        ' The optional project and office filters are appended as bare values, so C_Progetto and
        ' C_Sede must hold plain numbers.
        If Not IsNt(C_Progetto) Then
            sql = sql + vbCrLf & " and "
            sql = sql + vbCrLf & " idprogettorendiconto = "
            sql = sql & C_Progetto

        End If

        If Not IsNt(C_Sede) Then
            sql = sql + vbCrLf & " and "
            sql = sql + vbCrLf & " idsedecompetenza = "
            sql = sql & C_Sede

        End If
        sql = sql & vbCrLf & " and   ("
        sql = sql & vbCrLf & "  p.idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " p.IdProgettorendiconto"

        cn.Execute(sql)


        ' The correlated subquery fills Ricevuto only for projects already inserted above; a
        ' project with no rows on the transfers account gets NULL, which the next statement turns
        ' into 0.
        sql = "UPDATE " & NomeTabellaC_Trasf & " SET  Ricevuto ="

        sql = sql + vbCrLf & " ( SELECT"
        sql = sql + vbCrLf & "  SUM(p.EuroPrelievi - p.EuroDepositi) AS [SaldoEuro]"
        sql = sql + vbCrLf & " from partitadoppia P inner join conti on conti.idconto = P.idconto "
        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & " datatransazione between " & StringaData(Id_DataEsercizio)
        sql = sql + vbCrLf & " and " & StringaData(CDate(DataFine.Text))
        sql = sql + vbCrLf & " and "
        sql = sql + vbCrLf & " idprogettorendiconto =" & NomeTabellaC_Trasf & ".IdProgetto"
        sql = sql + vbCrLf & " and p.idconto = " & F_ContoTransfers()


        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " p.IdProgettorendiconto"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        sql = "UPDATE " & NomeTabellaC_Trasf & " SET  Ricevuto = 0 where Ricevuto IS NULL"

        cn.Execute(sql)
        sql = "UPDATE " & NomeTabellaC_Trasf & " SET  Inviato = 0 where Inviato IS NULL"

        cn.Execute(sql)

        ' Only rows with a nonzero sent or received balance are kept.
        sql = "DELETE FROM " & NomeTabellaC_Trasf & "  where Ricevuto= 0 AND  Inviato=0"
        cn.Execute(sql)

        Dim D_Transagrivato As Date
        ' A fiscal start in year Y gives January 1 of year Y+1, the cutoff for the extension date
        ' below.
        D_Transagrivato = DateSerial(Year(Id_DataEsercizio) + 1, 1, 1)


        ' Marks projects whose id is above 10000001 and whose IdDateProroga falls before that
        ' cutoff.
        sql = "UPDATE " & NomeTabellaC_Trasf & " SET Spunta = 1 "
        sql = sql + vbCrLf & " where  Idprogetto  > 10000001 "
        sql = sql + vbCrLf & " and exists (Select Id from progetti where id =" & NomeTabellaC_Trasf & ".Idprogetto "
        sql = sql + vbCrLf & " and IdDateProroga < " & StringaData(D_Transagrivato) & ")"
        cn.Execute(sql)



        Cursor = Cursors.Default
        Exit Sub

' Resume Next shows the message and carries on with the following statement, so the remaining
' steps and the cursor reset still run.
Errore_:     ' si verifica un errore 
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub CaricaChiusuraDareFondi()

        '   Tabella di partenza delle transazioni

        On Error GoTo Errore_

        sql = "DROP TABLE [" & NomeTabellaDareC_Trasf & "] "
        EseguiSqlComm(sql)

        ' Here any failing statement, the drop included, jumps to Errore_, which shows the
        ' message, saves sql via SalvaInTxtComando and leaves the method.
        sql = "CREATE TABLE [" & NomeTabellaDareC_Trasf & "] ("
        sql = sql & vbCrLf & "  [ID] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & vbCrLf & "  [InviatoValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [InviatoVal] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [InviatoEuro] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdSedeAmm] [int] NULL ,"
        sql = sql & vbCrLf & "  [Spunta] [Bit] not NULL default '0' "
        sql = sql + vbCrLf & ") "

        EseguiSqlComm(sql)

        sql = "INSERT INTO  " & NomeTabellaDareC_Trasf & "("
        sql = sql + vbCrLf & "  IdProgetto"
        sql = sql + vbCrLf & " ,  InviatoVal"
        sql = sql + vbCrLf & " ,  InviatoEuro"
        sql = sql + vbCrLf & " , IdValuta"
        sql = sql + vbCrLf & " , IdSedeCompetenza "
        sql = sql + vbCrLf & " , IdSedeAmm "
        sql = sql + vbCrLf & " , Spunta "
        sql = sql + vbCrLf & ") "
        sql = sql + vbCrLf & " SELECT"
        sql = sql + vbCrLf & " p.IdProgettorendiconto"
        ' InviatoVal sums the amounts in the original currency and InviatoEuro the euro amounts,
        ' while InviatoValuta is never filled and stays NULL.
        sql = sql + vbCrLf & ",  SUM(p.ImportoDepositi - p.ImportoPrelievi) AS [SaldoEuro]"
        sql = sql + vbCrLf & ",  SUM(p.EuroDepositi - p.EuroPrelievi) AS [SaldoEuro]"
        sql = sql + vbCrLf & ",  P.IdValuta"
        sql = sql + vbCrLf & " , P.IdSedeCompetenza "
        sql = sql + vbCrLf & " , P.IdSedeAmm "
        sql = sql + vbCrLf & " , 0 "


        sql = sql + vbCrLf & " from partitadoppia P inner join conti on conti.idconto = P.idconto "
        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & " datatransazione between " & StringaData(Id_DataEsercizio)
        sql = sql + vbCrLf & " and " & StringaData(CDate(DataFine.Text))
        If Not IsNt(C_Progetto) Then
            sql = sql + vbCrLf & " and "
            sql = sql + vbCrLf & " idprogettorendiconto = "
            sql = sql & C_Progetto

        End If

        If Not IsNt(C_Sede) Then
            sql = sql + vbCrLf & " and "
            sql = sql + vbCrLf & " idsedecompetenza = "
            sql = sql & C_Sede

        End If
        sql = sql + vbCrLf & " and   ("
        sql = sql + vbCrLf & "  p.idconto = " & F_ContoTransfers()
        sql = sql + vbCrLf & ")"

        ' Grouping also by currency and both offices lets one project yield several rows.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " p.IdProgettorendiconto"
        sql = sql & vbCrLf & ",  P.IdValuta"
        sql = sql & vbCrLf & " , P.IdSedeCompetenza "
        sql = sql & vbCrLf & " , P.IdSedeAmm "

        cn.Execute(sql)


        ' The subquery returns at most one row, because the first table holds one row per project;
        ' ISNULL gives 0 to projects missing there.
        sql = "Update " & NomeTabellaDareC_Trasf & " Set Spunta= " & "ISNULL((Select Spunta FROM " & NomeTabellaC_Trasf & " B where IdProgetto =" & NomeTabellaDareC_Trasf & ".IdProgetto), 0)"
        cn.Execute(sql)

        ' Rows with no balance in either currency or euro are removed.
        sql = "DELETE FROM  " & NomeTabellaDareC_Trasf & " WHERE    InviatoVal=0 and   InviatoEuro =0"
        cn.Execute(sql)
        Exit Sub
Errore_:     ' si verifica un errore 
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

    End Sub

#End Region


End Class
