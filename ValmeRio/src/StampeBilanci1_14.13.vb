' Builds a per-workstation scratch table for the project-by-currency analysis, in two column
' layouts. Each sub drops any existing table named TempAnalisiProgettiValuta followed by NomePc,
' then recreates it through the shared connection cn, assembling the statement in the shared sql
' string. Both subs target the same table name, so whichever runs last decides which columns later
' steps can fill. cn must be open and NomePc set before either sub is called.
Imports VB = Microsoft.VisualBasic
Imports System
Imports Microsoft.Win32
Imports ADODB
Imports System.Data.OleDb
Imports System.Math

Partial Module StampeBilanci1_14

    ''' <summary>
    ''' Recreates the scratch table in the shorter layout, with a single column each for Sent,
    ''' Ricevuto, RimbRicevuti and Compensazioni.
    ''' </summary>
    Public Sub CreaTabelleAnalisiProgettiValuta()
        ' The DROP fails when the table does not exist yet, for example on a workstation's first
        ' run, so its error is deliberately ignored.
        On Error Resume Next

        'CREO  TABELLA TEMPORANEA
        sql = " DROP Table [TempAnalisiProgettiValuta" & NomePc & "]  "
        cn.Execute(sql)
        ' From here on, a failure of the CREATE shows a message box instead of being silently
        ' skipped.
        On Error GoTo errExit
        'Crea tabella temporanea 
        sql = " CREATE Table [TempAnalisiProgettiValuta" & NomePc & "] ( "
        ' The Identity(1,1) column numbers rows 1, 2, 3 and so on as they are inserted, so inserts
        ' must not supply Id.
        sql = sql & vbCrLf & " Id int not null Identity(1,1)"
        sql = sql & vbCrLf & " ,IdProgetto Int Null"
        sql = sql & vbCrLf & " ,IdSede Int Null"
        sql = sql & vbCrLf & " ,IdValuta Int Null"
        sql = sql & vbCrLf & " ,IncLoco Bit Null"
        sql = sql & vbCrLf & " ,Anno Int Null"
        sql = sql & vbCrLf & " ,Budget Decimal(18,2) NULL"
        ' TassoBudget keeps six decimals because it holds a rate, while the amount columns keep
        ' two; for example, 1.234567 fits, but 1234567.0 exceeds the six integer digits allowed by
        ' Decimal(12,6).
        sql = sql & vbCrLf & " ,TassoBudget Decimal(12,6) NULL"
        sql = sql & vbCrLf & " ,BudgetEuro Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Speso Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoEl Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoItalia Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Introiti Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,IntroitiLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Sent Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Ricevuto Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RimbAOng Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RimbRicevuti Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,LoanRec Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,LoanSent Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Compensazioni Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RecuperoStruttura Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,AdvancedByNgo Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RipartitoLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,AltriDebitiLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,CostiExpat Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,ExpLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,CostiLocalStaff Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,CostiAltriLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,IntroitiOngLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,AcquistiFornitoriLoco  Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,PagFornitoriLoco  Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,PagDebitiLoco  Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,PagRimbDonorLoco  Decimal(18,2) NULL"
        sql = sql & vbCrLf & ")"

        ' The table exists only after this statement succeeds, and it starts empty.
        cn.Execute(sql)
        Exit Sub
errExit:
        ' Resume Next continues after the statement that failed. For a failed CREATE this reaches
        ' Exit Sub, so the caller gets no exception and carries on even though the table is
        ' missing.
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Same drop-and-create sequence as CreaTabelleAnalisiProgettiValuta, but with extra D and A
    ''' columns beside Sent, Ricevuto, RimbRicevuti and Compensazioni. Code that fills those columns
    ''' needs this sub to have run last.
    ''' </summary>
    Public Sub CreaTabelleAnalisiProgettiValutaNew()
        On Error Resume Next

        'CREO  TABELLA TEMPORANEA
        sql = " DROP Table [TempAnalisiProgettiValuta" & NomePc & "]  "
        ' As in the shorter layout, a missing table makes the DROP fail harmlessly.
        cn.Execute(sql)
        On Error GoTo errExit
        'Crea tabella temporanea 
        sql = " CREATE Table [TempAnalisiProgettiValuta" & NomePc & "] ( "
        sql = sql & vbCrLf & " Id int not null Identity(1,1)"
        sql = sql & vbCrLf & " ,IdProgetto Int Null"
        sql = sql & vbCrLf & " ,IdSede Int Null"
        sql = sql & vbCrLf & " ,IdValuta Int Null"
        sql = sql & vbCrLf & " ,IncLoco Bit Null"
        sql = sql & vbCrLf & " ,Anno Int Null"
        sql = sql & vbCrLf & " ,Budget Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,TassoBudget Decimal(12,6) NULL"
        sql = sql & vbCrLf & " ,BudgetEuro Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Speso Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoEl Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoItalia Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SpesoLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Introiti Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,IntroitiLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Sent Decimal(18,2) NULL"
        ' The SentD and SentA pair follow Sent, and the same pattern repeats for
        ' RicevutoD/RicevutoA, RimbRicevutiD/RimbRicevutiA and CompensazioniD/CompensazioniA.
        sql = sql & vbCrLf & " ,SentD Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,SentA Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Ricevuto Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RicevutoD Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RicevutoA Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RimbAOng Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RimbRicevuti Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RimbRicevutiD Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RimbRicevutiA Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,LoanRec Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,LoanSent Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,Compensazioni Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,CompensazioniD Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,CompensazioniA Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RecuperoStruttura Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,AdvancedByNgo Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,RipartitoLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,AltriDebitiLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,CostiExpat Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,ExpLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,CostiLocalStaff Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,CostiAltriLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,IntroitiOngLoco Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,AcquistiFornitoriLoco  Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,PagFornitoriLoco  Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,PagDebitiLoco  Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,PagRimbDonorLoco  Decimal(18,2) NULL"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)
        Exit Sub
errExit:
        ' The error text is shown to the user, and execution then resumes at Exit Sub.
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
