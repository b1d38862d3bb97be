' Rebuilds per-computer SQL work tables for journal and financial-statement exports, naming each
' one "Journal" plus NomePC so that each machine gets its own set. Each routine first drops the
' main table and its "CP" and "Curr" companions, then recreates them with CREATE TABLE text built
' in the shared sql string and run through the shared connection cn. CreaExpJournal and
' CreaExpStdFin size the tables from a column count. CreaExpJournal2C builds a fixed two-sided
' layout instead.
Imports ADODB
Imports System.Math
Imports System.Data.OleDb
Partial Module FunzioniXlsBudget
    Private Sub CreaExpJournal(ByVal NColonne As Integer)
        ' The drop errors are ignored so that a first run, when none of the tables exists yet,
        ' still goes on to the CREATE statements.
        On Error Resume Next
        sql = "  DROP TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & " "
        cn.Execute(sql)
        sql = "  DROP TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & "CP"
        cn.Execute(sql)
        sql = "  DROP TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & "Curr"
        cn.Execute(sql)
        ' From here on, any error jumps to L0.
        On Error GoTo L0
        sql = "  CREATE TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & " ("
        ' The main table gets a fixed block of transaction fields followed by a Debit/Credit pair
        ' for each export column.
        sql = "  CREATE TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & " ("
        sql = sql & vbCrLf & "   [ID] [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ",  [idconto] [int] NULL "
        sql = sql & vbCrLf & ",  [idcontatto] [int] NULL "
        sql = sql & vbCrLf & ",  [IdValuta] [int] NULL"
        sql = sql & vbCrLf & ",  [DataReport] [datetime] NULL "
        sql = sql & vbCrLf & ",  [dataTransazione] [datetime] NULL "
        sql = sql & vbCrLf & ",  [dataFattura] [datetime] NULL "
        sql = sql & vbCrLf & ",  [Numerofatturaacquisto] [nvarchar](25) NULL"
        sql = sql & vbCrLf & ",  [importodepositi] [numeric](19, 2) NULL"
        sql = sql & vbCrLf & ",  [importoPrelievi] [numeric](19, 2) NULL"
        sql = sql & vbCrLf & ",  [DareRendiconto] [numeric](19, 2) NULL"
        sql = sql & vbCrLf & ",  [TassoCambio] [numeric](19, 4) NULL"
        sql = sql & vbCrLf & ",  [description] [nvarchar](100) NULL"
        sql = sql & vbCrLf & ",  [contoreport] [nvarchar](25) NULL  "
        sql = sql & vbCrLf & ",  [nomeconto] [nvarchar](100) NULL "
        sql = sql & vbCrLf & ",  [nomesocietà] [nvarchar](100) NULL "
        sql = sql & vbCrLf & ",  [numerotransazione] [int] NULL"
        sql = sql & vbCrLf & ",  [numerotransazionetemp] [int] NULL"
        sql = sql & vbCrLf & ",  [idprogetto] [int] NULL"
        sql = sql & vbCrLf & ",  [Ref_nr] [nvarchar](50) NULL"
        sql = sql & vbCrLf & ",  [idsede] [int] NULL"
        ' With NColonne = 2 this adds Col1Debit, Col1Credit, Col2Debit and Col2Credit. With
        ' NColonne = 0 the loop does not run and only the fixed fields remain.
        For i = 1 To NColonne
            sql = sql & vbCrLf & ",  [Col" & i & "Debit] [numeric](19, 2) NULL"
            sql = sql & vbCrLf & ",  [Col" & i & "Credit] [numeric](19, 2) NULL"
        Next
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' The CP table is a single row of integer slots, Col0 through ColN. It has one more column
        ' than the count, so NColonne = 2 gives Col0, Col1 and Col2.
        sql = "  CREATE TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & "CP ("
        sql = sql & vbCrLf & "  [Col0] [Int] NULL"
        For i = 1 To NColonne
            sql = sql & vbCrLf & ",  [Col" & i & "] [Int] NULL"
        Next
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' The Curr table has exactly the same shape as the CP table.
        sql = "  CREATE TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & "Curr ("
        sql = sql & vbCrLf & "  [Col0] [Int] NULL"
        For i = 1 To NColonne
            sql = sql & vbCrLf & ",  [Col" & i & "] [Int] NULL"
        Next
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        Exit Sub
' The error is shown in a message box, and Resume Next continues with the statement after the one
' that failed. A failed CREATE therefore does not stop the creation of the remaining tables.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Creates one table that holds both the D and A sides of each movement on a single row, with
    ''' no per-column fields. The CP and Curr tables are dropped here but never recreated, so
    ''' neither exists after this routine runs.
    ''' </summary>
    Public Sub CreaExpJournal2C()
        On Error Resume Next
        sql = "  DROP TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & " "
        cn.Execute(sql)
        sql = "  DROP TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & "CP"
        cn.Execute(sql)
        sql = "  DROP TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & "Curr"
        cn.Execute(sql)
        On Error GoTo L0
        sql = "  CREATE TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & " ("
        sql = "  CREATE TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & " ("
        ' Each D field has an A counterpart: ID_D/ID_A, idcontoD/idcontoA, importoD/importoA,
        ' EuroD/EuroA and BadgeD/BadgeA. Each row also holds one shared exchange rate and its
        ' dates.
        sql = sql & vbCrLf & "   [ID] [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ",  [ID_D] [int]  NULL"
        sql = sql & vbCrLf & ",  [ID_A] [int] NULL"
        sql = sql & vbCrLf & ",  [dataTransazione] [datetime] NULL "
        sql = sql & vbCrLf & ",  [DataReport] [datetime] NULL "
        sql = sql & vbCrLf & ",  [dataFattura] [datetime] NULL "
        sql = sql & vbCrLf & ",  [description] [nvarchar](100) NULL"
        sql = sql & vbCrLf & ",  [Ref_nr] [nvarchar](50) NULL"
        sql = sql & vbCrLf & ",  [idcontoD] [int] NULL "
        sql = sql & vbCrLf & ",  [idcontattoD] [int] NULL "
        sql = sql & vbCrLf & ",  [IdValuta] [int] NULL"
        sql = sql & vbCrLf & ",  [numerotransazione] [int] NULL"
        sql = sql & vbCrLf & ",  [idsede] [int] NULL"
        sql = sql & vbCrLf & ",  [idprogetto] [int] NULL"
        sql = sql & vbCrLf & ",  [Numerofatturaacquisto] [nvarchar](25) NULL"
        sql = sql & vbCrLf & ",  [importoD] [numeric](19, 2) NULL"
        sql = sql & vbCrLf & ",  [EuroD] [numeric](19, 2) NULL"
        sql = sql & vbCrLf & ",  [DareRendiconto] [numeric](19, 2) NULL"
        sql = sql & vbCrLf & ",  [importoA] [numeric](19, 2) NULL"
        sql = sql & vbCrLf & ",  [EuroA] [numeric](19, 2) NULL"
        sql = sql & vbCrLf & ",  [AvereRendiconto] [numeric](19, 2) NULL"
        sql = sql & vbCrLf & ",  [TassoCambio] [numeric](19, 4) NULL"

        sql = sql & vbCrLf & ",  [idcontoA] [int] NULL "
        sql = sql & vbCrLf & ",  [idcontattoA] [int] NULL "
        sql = sql & vbCrLf & ",  [BadgeD] [Nvarchar](25) NULL"
        sql = sql & vbCrLf & ",  [BadgeA] [Nvarchar](25) NULL"
        ' Only the main table is created before the routine exits.
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Builds the financial-statement variant, where each export column holds a single balance
    ''' instead of a debit/credit pair. The companion tables follow the same layout as in
    ''' CreaExpJournal.
    ''' </summary>
    Private Sub CreaExpStdFin(ByVal NColonne As Integer)
        On Error Resume Next
        sql = "  DROP TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & " "
        cn.Execute(sql)
        sql = "  DROP TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & "CP "
        cn.Execute(sql)
        sql = "  DROP TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & "Curr "
        cn.Execute(sql)
        On Error GoTo L0
        sql = "  CREATE TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & " ("
        sql = sql & vbCrLf & "   [ID] [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ",  [idProgetto] [int] NULL "
        sql = sql & vbCrLf & ",  [IdValuta] [int] NULL"
        sql = sql & vbCrLf & ",  [idsede] [int] NULL"
        sql = sql & vbCrLf & ",  [idsedeCompetenza] [int] NULL"
        ' With NColonne = 3 this adds Col1Balance, Col2Balance and Col3Balance, one numeric(19,2)
        ' field per column.
        For i = 1 To NColonne
            sql = sql & vbCrLf & ",  [Col" & i & "Balance] [numeric](19, 2) NULL"
        Next
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' As in CreaExpJournal, the CP and Curr tables run from Col0 to ColN, which is one column
        ' more than NColonne.
        sql = "  CREATE TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & "CP ("
        sql = sql & vbCrLf & "  [Col0] [Int] NULL"
        For i = 1 To NColonne
            sql = sql & vbCrLf & ",  [Col" & i & "] [Int] NULL"
        Next
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        sql = "  CREATE TABLE "
        sql = sql & vbCrLf & "  Journal" & NomePC & "Curr ("
        sql = sql & vbCrLf & "  [Col0] [Int] NULL"
        For i = 1 To NColonne
            sql = sql & vbCrLf & ",  [Col" & i & "] [Int] NULL"
        Next
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
