' Creates the SQL tables for the ETS financial-statement reclassification: account mappings,
' mission-report texts by type and year, activity areas, statement sections, cash-flow rows and
' two link tables. Each CREATE TABLE statement is put into Ssql and run on cn_Synchro in a fixed
' order. Ssql is the only state shared with the error handler. The handler logs the failed
' statement through SalvaInTxtComando and resumes at the next statement, so one failure, such as a
' table that already exists, does not stop the others from being created.
Partial Module CreaTabelle_14

    ''' <summary>
    ''' Holds the statement being run, so that the error handler can log exactly the text that
    ''' failed.
    ''' </summary>
    Dim Ssql As String
    Public Sub CreaTabBilanciETS()
        On Error GoTo Errore
        ' The layout matches BilancioRiclETSConn below except that here IdArea is NOT NULL and the
        ' last column is IdEtsConn, where the other table has IdEcon.
        Ssql = "CREATE TABLE BilancioRiclETS (Id Int Not NULL,
        IdModello Int Not NULL,IdQuadro Int Not NULL,IdArea Int Not NULL,Par1 Nvarchar(2) NULL,Par2 Nvarchar(3) NULL, 
        Par3 Nvarchar(3) NULL, Par4 Nvarchar(3) NULL, Par5 Nvarchar(3) NULL, IdGruppi Nvarchar(20) NULL,Mastro Nvarchar(200) NULL, 
        Conto Nvarchar(200) NULL,Sottoconto Nvarchar(200) NULL,NomeConto Nvarchar(200) NULL, IdEtsConn Int NULL)"
        cn_Synchro.Execute(Ssql)
        Ssql = "CREATE TABLE BilancioRelazioneDiMissione (IdTipo Int NOT NULL, Descrizione NVarChar(800) Not Null)"
        cn_Synchro.Execute(Ssql)
        ' IDENTITY(1,1) numbers rows from 1 upward. Fatto becomes 0 whenever an insert leaves it
        ' out.
        Ssql = "CREATE TABLE BilancioRelazioneDiMissioneAnni (IdNum int NOT NULL  IDENTITY(1,1),IdTipo Int NOT NULL, Anno INT NULL, Descrizione NVarChar(800) Not Null, Fatto Bit Not NULL default 0)"
        cn_Synchro.Execute(Ssql)
        Ssql = "CREATE TABLE BilancioAreeAttETS (IdTipo Int NOT NULL, DescrArea Nvarchar(40) Not Null, IdArea Int Not NULL, Capitolo Nvarchar(1) NOT NULL, IdAreaAdO Int  NULL)"
        cn_Synchro.Execute(Ssql)
        Ssql = "CREATE TABLE BilancioQuadriETS (Id Int NOT NULL, IdModello Int NOT NULL, DescrModello Nvarchar(25) NULL, 
        IdQuadro Int NOT NULL, Quadro Nvarchar(40) NULL, Modello Nvarchar(100) NULL, IdQuadroCEE Int NULL, 
        IdArea Int NULL)"
        cn_Synchro.Execute(Ssql)
        Ssql = "CREATE TABLE BilancioQuadriETS_CashFlow (Id Int NOT NULL,IdTipo Int NOT NULL, DescrModello Nvarchar(25) Not Null, 
        IdOrdine Int NOT NULL, Quadro Nvarchar(80) NOT NULL, Modello Nvarchar(10) NOT NULL)"
        cn_Synchro.Execute(Ssql)
        Ssql = "CREATE TABLE BilancioRiclETSConn (Id Int Not NULL,
        IdModello Int Not NULL,IdQuadro Int Not NULL,IdArea Int NULL,Par1 Nvarchar(2) NULL,Par2 Nvarchar(3) NULL, 
        Par3 Nvarchar(3) NULL, Par4 Nvarchar(3) NULL, Par5 Nvarchar(3) NULL, IdGruppi Nvarchar(20) NULL,Mastro Nvarchar(200) NULL,
        Conto Nvarchar(200) NULL,Sottoconto Nvarchar(200) NULL,NomeConto Nvarchar(200) NULL, IdEcon int NULL)"
        cn_Synchro.Execute(Ssql)
        ' This statement is assembled in sql rather than Ssql and copied into Ssql before it runs,
        ' so a failure still logs the full text.
        sql = "CREATE TABLE BilRendicontoGestionaleConn ("
        sql += vbCrLf & " IdEcon Int Not NULL Default (0)"
        sql += vbCrLf & " , NomeConto Nvarchar(100) NULL"
        ' The groups with suffixes _1 to _5 each repeat the same seven columns (Par1 to Par5,
        ' IdGruppi, NomeConto), so one row holds five such sets beside its own IdEcon and
        ' NomeConto.
        sql += vbCrLf & " , Par1_1 Nvarchar(2) NULL, Par2_1 Nvarchar(3) NULL, Par3_1 Nvarchar(3) NULL, Par4_1 Nvarchar(3) NULL, Par5_1 Nvarchar(3) NULL, IdGruppi_1 Nvarchar(20) NULL, NomeConto_1 Nvarchar(100) NULL"
        sql += vbCrLf & " , Par1_2 Nvarchar(2) NULL, Par2_2 Nvarchar(3) NULL, Par3_2 Nvarchar(3) NULL, Par4_2 Nvarchar(3) NULL, Par5_2 Nvarchar(3) NULL, IdGruppi_2 Nvarchar(20) NULL, NomeConto_2 Nvarchar(100) NULL"
        sql += vbCrLf & " , Par1_3 Nvarchar(2) NULL, Par2_3 Nvarchar(3) NULL, Par3_3 Nvarchar(3) NULL, Par4_3 Nvarchar(3) NULL, Par5_3 Nvarchar(3) NULL, IdGruppi_3 Nvarchar(20) NULL, NomeConto_3 Nvarchar(100) NULL"
        sql += vbCrLf & " , Par1_4 Nvarchar(2) NULL, Par2_4 Nvarchar(3) NULL, Par3_4 Nvarchar(3) NULL, Par4_4 Nvarchar(3) NULL, Par5_4 Nvarchar(3) NULL, IdGruppi_4 Nvarchar(20) NULL, NomeConto_4 Nvarchar(100) NULL"
        sql += vbCrLf & " , Par1_5 Nvarchar(2) NULL, Par2_5 Nvarchar(3) NULL, Par3_5 Nvarchar(3) NULL, Par4_5 Nvarchar(3) NULL, Par5_5 Nvarchar(3) NULL, IdGruppi_5 Nvarchar(20) NULL, NomeConto_5 Nvarchar(100) NULL"
        sql += vbCrLf & ")"
        Ssql = sql
        cn_Synchro.Execute(Ssql)
        ' Each column goes on its own vbCrLf line, so a logged failure shows one column per line.
        Ssql = "CREATE TABLE  BilancioRiclETSConnOneriCee ("
        Ssql += vbCrLf & " IdNum int NOT NULL  "
        Ssql += vbCrLf & " ,IdQuadro int NULL"
        Ssql += vbCrLf & " ,IDMacroCee int NULL"
        Ssql += vbCrLf & " ,IdCodiceNew nvarchar (25)  NULL"
        Ssql += vbCrLf & " ,IdCodice nvarchar (25)  NULL"
        Ssql += vbCrLf & " ,Ledger nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,Master nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,Conto nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,IdGroup nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,IdGruppoC nvarchar(25) NULL"
        Ssql += vbCrLf & " ,IdGruppoC1 nvarchar(25) NULL"
        Ssql += vbCrLf & " ,IdGruppoC2 nvarchar(25) NULL"
        Ssql += vbCrLf & " ,IdGruppoC3 nvarchar(25) NULL"
        Ssql += vbCrLf & " ,IdNumOrigine int NULL"
        Ssql += vbCrLf & " ,BilancioRiclETSConn nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,IdNumOneri int NULL"
        Ssql += vbCrLf & " ,BilRendicontoGestionaleConn nvarchar (255)  NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Exit Sub stops the normal path from falling into the handler.
        Exit Sub
Errore:
        ' After the statement is logged, Resume Next continues after the failed Execute, so the
        ' remaining tables are still attempted.
        SalvaInTxtComando(Ssql)
        Resume Next
    End Sub

End Module
