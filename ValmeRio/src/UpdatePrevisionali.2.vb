' Builds a scratch SQL table of per-account budget rows for one project, one site or all current
' projects, and hands it to the Excel report routine XLS_MepRapido. The steps run in a fixed
' order: drop any leftover table, create it with Mese/Spese column pairs for each year in the
' range, insert one row per account, and fill the monthly columns from previsionaleanno. It then
' totals Spent, optionally divides amounts by each project's TassoBudget, turns NULL months into
' 0, derives Unspent, exports and drops the table. Every statement goes through the module-level
' connection cn and string sql, and the table name MEP plus NomePc is shared by all of them. Any
' failure after the CREATE step jumps to a single message handler.
Imports ADODB
Imports System.Management
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Imports Microsoft.Office.Interop.Excel

Partial Module UpdatePrevisionali

    ''' <summary>
    ''' C_progetto and C_Sede select the rows, and each is treated as absent when IsNt returns True
    ''' for it. Datainizio and DataFine only set which calendar years get columns and data. The days
    ''' and months inside those dates play no part.
    ''' </summary>
    Public Sub CaricaMepTemp(ByVal C_progetto As Double, ByVal C_Sede As Double, ByVal Datainizio As Date, ByVal DataFine As Date)

        ' On Error GoTo L0



        Dim q As Integer

        ' The start year is taken before Datainizio is rewritten. It becomes the lower bound on
        ' Year(IdDateProroga) in the site and all-projects filters.
        Dim annoPCS As Integer = Year(Datainizio)
        ' The range is moved back to 1 January of the start year, so year column group 1 always
        ' holds that year's months 1 to 12. Dataini, which is later passed to XLS_MepRapido,
        ' inherits this normalized date.
        Datainizio = DateSerial(Year(Datainizio), 1, 1)

        Dim Dataini As Date = Datainizio
        Dim datafin As Date = DataFine

        Dim Datainizio0 As Date = Dataini
        Dim DataFine0 As Date = datafin

        ' The count is of calendar years, not elapsed time. A start anywhere in year Y and an end
        ' anywhere in Y+2 give anni = 3. An end in an earlier year than the start gives 0 or less,
        ' so the fill loops below never run.
        Dim anni As Integer = Year(DataFine) - Year(Datainizio) + 1

        Dim Mesi As Integer = Int(DateDiff(DateInterval.Month, Dataini, datafin, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) + 1
        Mesi = anni * 12


        ' The table is named MEP followed by NomePc, so runs with different NomePc values work on
        ' separate tables. Id is an identity column that the INSERT never supplies. Description is
        ' never written here, so it stays NULL.
        sql = "CREATE TABLE MEP" & NomePc & "  ("
        sql = sql + vbCrLf + "   [Id]  [int] IDENTITY(1 ,1) NOT NULL "
        sql = sql + vbCrLf + "  , [IDProgetto]  [int] NULL "
        sql = sql + vbCrLf + "  , [IDConto]  [int] NULL "
        sql = sql + vbCrLf + "  , [IdSede]  [int] NULL "
        sql = sql + vbCrLf + "  , [IdValuta]  [int] NULL "
        sql = sql + vbCrLf + "  , [TitoloBreve]  [nvarchar](30) NULL "
        sql = sql + vbCrLf + "  , [IdDateStart]  [datetime] NULL "
        sql = sql + vbCrLf + "  , [IdDateProroga]  [datetime] NULL "
        sql = sql + vbCrLf + "  , [Città] [nvarchar](50) NULL"
        sql = sql + vbCrLf + "  , [Curr] [nvarchar](5) NULL"
        sql = sql + vbCrLf + "  , [TassoBudget]  [numeric](19, 6) NULL "
        sql = sql + vbCrLf + "  , [Category] [nvarchar](20) NULL"
        sql = sql + vbCrLf + "  , [TipoConto] [nvarchar](100) NULL"
        sql = sql + vbCrLf + "  , [BudgetItem] [nvarchar](40) NULL"
        sql = sql + vbCrLf + "  , [NomeConto] [nvarchar](100) NULL"
        sql = sql + vbCrLf + "  , [Description] [nvarchar](5) NULL"
        sql = sql + vbCrLf + "  , [GlobalBudget] [numeric](19, 2) NULL "
        sql = sql + vbCrLf + "  , [Spent] [numeric](19, 2) NULL "
        sql = sql + vbCrLf + "  , [Unspent] [numeric](19, 2) NULL "


        ' Column names are Mese/Spese + year index + two-digit month. Mese101 is year 1, January,
        ' and Spese1012 is year 10, December. The UPDATE loops build the same names with q &
        ' Format(i, "00").
        sql = sql + vbCrLf + "  , [Mese101]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Spese101]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Mese102]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Spese102]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Mese103]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Spese103]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Mese104]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Spese104]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Mese105]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Spese105]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Mese106]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Spese106]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Mese107]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Spese107]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Mese108]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Spese108]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Mese109]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Spese109]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Mese110]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Spese110]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Mese111]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Spese111]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Mese112]  [decimal](18, 2) NULL"
        sql = sql + vbCrLf + "  , [Spese112]  [decimal](18, 2) NULL"


        ' Years are added in groups by threshold. anni of 2 or 3 creates years 1 to 3, anni of 4
        ' or 5 creates years 1 to 5, and each later year is added one at a time up to year 10.
        ' Columns beyond anni are created but are never filled or zero-filled, so they remain
        ' NULL. A range longer than ten years makes the first UPDATE on a missing column fail, and
        ' control goes to L0.
        If anni > 1 Then
            sql = sql + vbCrLf + "  , [Mese201]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese201]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese202]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese202]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese203]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese203]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese204]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese204]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese205]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese205]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese206]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese206]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese207]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese207]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese208]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese208]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese209]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese209]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese210]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese210]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese211]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese211]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese212]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese212]  [decimal](18, 2) NULL"

            sql = sql + vbCrLf + "  , [Mese301]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese301]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese302]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese302]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese303]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese303]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese304]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese304]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese305]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese305]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese306]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese306]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese307]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese307]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese308]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese308]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese309]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese309]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese310]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese310]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese311]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese311]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese312]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese312]  [decimal](18, 2) NULL"
        End If
        ' Years 4 and 5 arrive together when anni is 4 or more.
        If anni > 3 Then
            sql = sql + vbCrLf + "  , [Mese401]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese401]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese402]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese402]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese403]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese403]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese404]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese404]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese405]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese405]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese406]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese406]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese407]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese407]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese408]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese408]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese409]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese409]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese410]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese410]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese411]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese411]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese412]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese412]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese501]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese501]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese502]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese502]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese503]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese503]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese504]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese504]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese505]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese505]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese506]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese506]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese507]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese507]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese508]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese508]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese509]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese509]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese510]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese510]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese511]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese511]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese512]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese512]  [decimal](18, 2) NULL"

        End If
        ' From year 6 onward each threshold adds exactly one year, so anni of 6 creates years 1 to
        ' 6.
        If anni > 5 Then
            sql = sql + vbCrLf + "  , [Mese601]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese601]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese602]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese602]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese603]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese603]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese604]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese604]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese605]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese605]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese606]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese606]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese607]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese607]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese608]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese608]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese609]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese609]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese610]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese610]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese611]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese611]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese612]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese612]  [decimal](18, 2) NULL"
        End If
        If anni > 6 Then
            sql = sql + vbCrLf + "  , [Mese701]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese701]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese702]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese702]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese703]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese703]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese704]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese704]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese705]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese705]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese706]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese706]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese707]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese707]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese708]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese708]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese709]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese709]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese710]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese710]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese711]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese711]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese712]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese712]  [decimal](18, 2) NULL"

        End If
        If anni > 7 Then
            sql = sql + vbCrLf + "  , [Mese801]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese801]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese802]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese802]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese803]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese803]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese804]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese804]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese805]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese805]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese806]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese806]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese807]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese807]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese808]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese808]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese809]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese809]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese810]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese810]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese811]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese811]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese812]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese812]  [decimal](18, 2) NULL"

        End If
        If anni > 8 Then
            sql = sql + vbCrLf + "  , [Mese901]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese901]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese902]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese902]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese903]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese903]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese904]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese904]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese905]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese905]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese906]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese906]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese907]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese907]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese908]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese908]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese909]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese909]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese910]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese910]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese911]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese911]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese912]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese912]  [decimal](18, 2) NULL"

        End If
        ' Year 10 is the last group defined. Its names become five digits long, for example
        ' Mese1001.
        If anni > 9 Then
            sql = sql + vbCrLf + "  , [Mese1001]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese1001]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese1002]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese1002]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese1003]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese1003]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese1004]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese1004]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese1005]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese1005]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese1006]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese1006]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese1007]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese1007]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese1008]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese1008]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese1009]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese1009]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese1010]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese1010]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese1011]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese1011]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Mese1012]  [decimal](18, 2) NULL"
            sql = sql + vbCrLf + "  , [Spese1012]  [decimal](18, 2) NULL"

        End If

        ' The closing parenthesis ends the column list. Every optional group starts with a comma,
        ' so the list stays valid whichever groups were appended.
        sql = sql + vbCrLf + ")"


        ' Any table left behind by an earlier failed run is removed first. The error raised when
        ' no table exists is ignored.
        On Error Resume Next
        cn.Execute("DROP TABLE MEP" & NomePc)

        ' From here on, any failing statement jumps to L0, which shows the message and skips the
        ' export and the final DROP.
        On Error GoTo L0
        cn.Execute(sql)


        ' INSERT ... SELECT matches columns by position, not by name. Category therefore receives
        ' contiTitoli.BudgetItem, TipoConto receives contiTitoli.Titolo, BudgetItem receives
        ' conti.ContoReport and Curr receives valute.Descrizione.
        sql = "INSERT INTO MEP" & NomePc & "  ("

        sql = sql + vbCrLf + "  IDProgetto "
        sql = sql + vbCrLf + "  , IDConto "
        sql = sql + vbCrLf + "  , IdSede "
        sql = sql + vbCrLf + "  , IdValuta "
        sql = sql + vbCrLf + "  , TitoloBreve "
        sql = sql + vbCrLf + "  , IdDateStart "
        sql = sql + vbCrLf + "  , IdDateProroga "
        sql = sql + vbCrLf + "  , Città "
        sql = sql + vbCrLf + "  , Curr "
        sql = sql + vbCrLf + "  , TassoBudget "
        sql = sql + vbCrLf + "  , Category "
        sql = sql + vbCrLf + "  , TipoConto "
        sql = sql + vbCrLf + "  , BudgetItem "
        sql = sql + vbCrLf + "  , NomeConto "
        sql = sql + vbCrLf + "  , GlobalBudget "
        sql = sql + vbCrLf + " ) "

        ' TOP (100) PERCENT keeps every row selected. The ORDER BY at the end is part of this
        ' SELECT.
        sql = sql + vbCrLf + " SELECT TOP (100) PERCENT "


        sql = sql + vbCrLf + " progetti.ID"
        sql = sql + vbCrLf + " , conti.IdConto"
        ' With a site given, its number is written as a literal into IdSede on every row. This
        ' includes rows admitted by the project-Id alternative below, whose own site may differ.
        If IsNt(C_Sede) = False Then
            sql = sql + vbCrLf + " , " & C_Sede
        Else
            sql = sql + vbCrLf + " , elencosedi.IdSede"
        End If
        sql = sql + vbCrLf + " , progetti.IdValutaReport"
        sql = sql + vbCrLf + " , progetti.TitoloBreve"
        sql = sql + vbCrLf + " , progetti.IdDateStart"
        sql = sql + vbCrLf + " , progetti.IdDateProroga"
        sql = sql + vbCrLf + " , elencosedi.Città"
        sql = sql + vbCrLf + " , valute.Descrizione"
        sql = sql + vbCrLf + " , progettitermine.TassoBudget"
        sql = sql + vbCrLf + " , contiTitoli.BudgetItem"
        sql = sql + vbCrLf + " , contiTitoli.Titolo"
        sql = sql + vbCrLf + " , conti.ContoReport"
        sql = sql + vbCrLf + " , conti.NomeConto"
        ' The budget is first plus revisions. If either value is NULL, GlobalBudget becomes NULL.
        sql = sql + vbCrLf + " , conti.FirstBudget + conti.Revisions AS Budget"


        sql = sql + vbCrLf + " FROM  "
        sql = sql + vbCrLf + " progetti "
        ' The inner joins drop accounts whose project has no progettitermine, elencosedi or valute
        ' row. The LEFT JOIN keeps accounts without a title and leaves Category and TipoConto
        ' NULL.
        sql = sql + vbCrLf + " INNER JOIN conti ON progetti.ID = conti.IDprogetto "
        sql = sql + vbCrLf + " LEFT JOIN contiTitoli ON contiTitoli.IDTitolo = conti.IdTitolo "
        sql = sql + vbCrLf + " INNER JOIN progettitermine ON progetti.ID = progettitermine.ID "
        sql = sql + vbCrLf + " INNER JOIN elencosedi ON progetti.IdSede = elencosedi.IdSede "
        sql = sql + vbCrLf + " INNER JOIN valute ON progetti.IdValutaReport = valute.Id "
        sql = sql + vbCrLf + " WHERE (conti.IdMastro = 4)" 'Escludo quelli da pagare

        ' There are three filter cases. A given site selects projects of that site or the project
        ' with Id 10000001, limited to those whose IdDateProroga year is at least the start year,
        ' and C_progetto is not used. With no site and no project, only the year limit applies.
        ' With no site but a project, only that Id is selected, plus whatever Stringa_UnioneID
        ' adds when S_Unione is set, with no year limit.
        If IsNt(C_Sede) = False Then
            sql = sql + vbCrLf + " AND (progetti.IdSede =  " & C_Sede
            sql = sql + vbCrLf + " OR progetti.Id =  10000001)"
            sql = sql + vbCrLf + " AND (Year(progetti.IdDateProroga) >= " & annoPCS & ")"
        Else
            If IsNt(C_progetto) = True Then
                sql = sql + vbCrLf + " AND (Year(progetti.IdDateProroga) >= " & annoPCS & ")"
            Else
                If IsNt(C_progetto) = False Then
                    ' The parenthesis opened here is closed by the line after the optional
                    ' Stringa_UnioneID text, so that text is appended inside the same condition as
                    ' the Id test.
                    sql = sql + vbCrLf + " AND (progetti.Id =  " & C_progetto
                    If S_Unione Then sql = sql + vbCrLf + Stringa_UnioneID
                    sql = sql + vbCrLf + " )  "
                End If
            End If
        End If
        ' Rows are ordered by project title, then title item, then report account, as the SELECT
        ' produces them for the INSERT.
        sql = sql + vbCrLf + " ORDER BY "
        sql = sql + vbCrLf + " progetti.TitoloBreve"
        sql = sql + vbCrLf + " , contiTitoli.BudgetItem"
        sql = sql + vbCrLf + " , conti.ContoReport"

        cn.Execute(sql)

        ' Year group q is matched to calendar year annoPCS. q = 1 is the normalized start year and
        ' each outer pass adds one to both.
        q = 1
        annoPCS = Year(Dataini)
        Do While q <= anni

            i = 1
            Do While i <= 12
                sql = "UPDATE MEP" & NomePc & "  "
                ' Two UPDATEs run per month, one for Mese and one for Spese, giving 24 × anni
                ' statements in total. For q = 2 and i = 3 the target column is Mese203.
                sql = sql + vbCrLf + " set Mese" & q & Format(i, "00")
                ' The source column in previsionaleanno has no padding (mese3), while the target
                ' does (Mese203). The correlated subquery sums every previsionaleanno row with the
                ' same project, account and year. When no row matches, SUM returns NULL, which the
                ' zero-fill pass below replaces.
                sql = sql + vbCrLf + " = (Select Sum(mese" & i & ") as mese from previsionaleanno "

                sql = sql + vbCrLf + " where  IdProposta = MEP" & NomePc & ".idprogetto  "
                sql = sql + vbCrLf + " and Anno =" & annoPCS

                sql = sql + vbCrLf + " and idconto =MEP" & NomePc & ".idconto"
                sql = sql + vbCrLf + ")"
                cn.Execute(sql)

                sql = "UPDATE MEP" & NomePc & "  "
                sql = sql + vbCrLf + " set Spese" & q & Format(i, "00")
                ' Same lookup as the Mese update, reading Spese1 to Spese12 of the same year into
                ' the Spese columns.
                sql = sql + vbCrLf + " = (Select Sum(Spese" & i & ") as mese from previsionaleanno "

                sql = sql + vbCrLf + " where IdProposta = MEP" & NomePc & ".idprogetto  "
                sql = sql + vbCrLf + " and Anno =" & annoPCS

                sql = sql + vbCrLf + " and idconto =MEP" & NomePc & ".idconto"
                sql = sql + vbCrLf + ")"
                cn.Execute(sql)

                i = i + 1
            Loop
            annoPCS = annoPCS + 1
            q = q + 1
        Loop


        sql = "UPDATE MEP" & NomePc & "  "
        ' Spent adds all twelve Spese columns across every year stored for the project and
        ' account, not just the report range. A previsionaleanno row with any NULL month yields
        ' NULL for that row, and SUM then skips it. If no row matches, Spent is NULL.
        sql = sql + vbCrLf + " set Spent = (Select Sum(Spese1+Spese2+Spese3+spese4+Spese5+Spese6+Spese7+spese8+Spese9+Spese10+Spese11+Spese12) as mese from previsionaleanno "
        sql = sql + vbCrLf + " where IdProposta = MEP" & NomePc & ".idprogetto  "
        sql = sql + vbCrLf + " and idconto =MEP" & NomePc & ".idconto"
        sql = sql + vbCrLf + ")"
        cn.Execute(sql)

        ' Amounts are converted only when no project is chosen, because rows from different
        ' projects are then shown together. With a single project they stay in that project's
        ' report currency, which matches the Valuta label set further down. This block converts
        ' GlobalBudget, Spent and each Mese/Spese column.
        If IsNt(C_progetto) = True Then
            sql = "UPDATE MEP" & NomePc & "  "
            sql = sql + vbCrLf + " set GlobalBudget"
            ' This divides by the project's rate. For example, a budget of 1000 with TassoBudget
            ' 1.25 becomes 800. A NULL rate gives NULL. A zero rate makes the statement fail, and
            ' the handler at L0 then stops the report. Rows with IdValuta
            ' of 1001 or below keep their amounts.
            sql = sql + vbCrLf + " = GlobalBudget *1/TassoBudget, Spent = Spent *1/TassoBudget where idValuta > 1001"
            cn.Execute(sql)

            ' Conversione dei Dati in euro

            q = 1
            ' Each monthly column is divided by the same row rate, only for rows with idValuta
            ' above 1001. The rule runs over years 1 to anni, and NULL months stay NULL until the
            ' next pass. The annoPCS increments here have no effect on the statements.
            Do While q <= anni
                i = 1
                Do While i <= 12
                    sql = "UPDATE MEP" & NomePc & "  "
                    sql = sql + vbCrLf + " set Mese" & q & Format(i, "00")
                    sql = sql + vbCrLf + " = Mese" & q & Format(i, "00") & " *1/TassoBudget where idValuta > 1001"
                    cn.Execute(sql)

                    sql = "UPDATE MEP" & NomePc & "  "
                    sql = sql + vbCrLf + " set Spese" & q & Format(i, "00")
                    sql = sql + vbCrLf + " = Spese" & q & Format(i, "00") & " *1/TassoBudget where idValuta > 1001"
                    cn.Execute(sql)

                    i = i + 1
                Loop
                annoPCS = annoPCS + 1
                q = q + 1
            Loop

        End If
        'Conversione finita

        q = 1
        ' Replaces the NULL left by months with no previsionaleanno data, so the export sees 0 in
        ' every filled year column. GlobalBudget and Spent are not zero-filled here.
        Do While q <= anni
            i = 1
            Do While i <= 12
                sql = "UPDATE MEP" & NomePc & "  "
                sql = sql + vbCrLf + " set Mese" & q & Format(i, "00")
                sql = sql + vbCrLf + " = 0 "
                sql = sql + vbCrLf + " where "

                sql = sql + vbCrLf + " Mese" & q & Format(i, "00")
                sql = sql + vbCrLf + "  IS NULL "
                cn.Execute(sql)

                sql = "UPDATE MEP" & NomePc & "  "
                sql = sql + vbCrLf + " set Spese" & q & Format(i, "00")
                sql = sql + vbCrLf + " = 0 "
                sql = sql + vbCrLf + " where  "

                sql = sql + vbCrLf + " Spese" & q & Format(i, "00")
                sql = sql + vbCrLf + "  IS NULL "
                cn.Execute(sql)


                i = i + 1
            Loop
            annoPCS = annoPCS + 1
            q = q + 1
        Loop


        sql = "UPDATE MEP" & NomePc & "  "
        ' This runs after the conversion, so both operands are in the same units. For example,
        ' GlobalBudget 800 and Spent 300 give 500. If either value is NULL, Unspent is NULL.
        sql = sql + vbCrLf + " set Unspent= GlobalBudget-Spent  "
        cn.Execute(sql)

        annoPCS = Year(Datainizio)
        ' "Euro" is the label used when no project is chosen, which is also the case where the
        ' conversion above ran.
        Dim Valuta As String = "Euro"

        If IsNt(C_progetto) = False Then
            ' With a single project, the label is the ISO code returned by F_ValutaIso for the
            ' value F_ValutaReport gives for that project, matching the unconverted amounts.
            Dim ValutaX As Double = F_ValutaReport(C_progetto)

            Valuta = F_ValutaIso(ValutaX)
        End If

        ' Receives the year count and the 1 January start date, not the original start date. The
        ' call runs while the table still exists, before the DROP that follows.
        XLS_MepRapido(C_progetto, anni, Dataini, datafin, C_Sede, Valuta)

        ' The DROP is skipped when a step failed; the next run drops the table before creating it.
        sql = "DROP TABLE MEP" & NomePc
        cn.Execute(sql)


        ' On success the message at L0 is skipped.
        GoTo Fine69

' Shows the error text and then ends normally, so the caller gets no exception and cannot tell the
' report failed.
L0:
        MsgBox(Err.Description)
Fine69:

    End Sub


End Module
