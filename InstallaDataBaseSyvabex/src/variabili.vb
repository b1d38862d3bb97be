''' <summary>
''' Holds the program-wide state shared by all modules as public fields: current ids, paths, names,
''' flags, dates and scratch strings. It also offers a routine that ends running Access processes.
''' Any module can read or change these fields, so their values depend on the order in which other
''' code runs.
''' </summary>
Module variabili
    ''' <summary>
    ''' In VB.NET the trailing As String also applies to NomeDataBaseDati, so both it and Percorso
    ''' are Strings. Fso and PerT are late-bound Objects.
    ''' </summary>
    Public Fso As Object, NomeDataBaseDati, Percorso As String, PerT As Object
    Public Id_Stato As Integer
    Public CondividiSedi As Boolean

    Public Id_contoApertura As Boolean
    Public ImportaFileMdb As String
    Public NomeTabella As String
    Public C_linea_finanziaria As Double
    Public C_linea_da_caricare As Double
    Public C_conto_2 As Double
    Public C_fornitore_2 As Double
    Public C_progetto_1 As Double
    Public C_IdGruppo_2 As Double
    Public C_SedeCompetenza As Double
    Public Data_fattura As Date
    Public Copia_dati As Boolean
    Public comodo_uid As String
    ''' <summary>
    ''' Long here is 64-bit, unlike the Integer fields.
    ''' </summary>
    Public IdSource As Long
    Public pathNAME As String
    Public Sub Azzera_Variabili()
        On Error Resume Next
        Exit Sub
        ApriDbSede.Nuovo_db = ""
        comodo_uid = ""
        C_SedeCompetenza = 0
        ApriDbSede.S_C_Temp = ""
        Città_Db = ""
        ApriDbSede.Stringa = ""
        Val_Data = ""
        sql = ""
        C_Sezionale_Iva = 0
        C_fattura = 0
        i = 0
        C_TipoIva = ""
        Passo_attuale1 = 0
        passi_attuale = 0
        Passi1 = 0
        varrtn = ""
        Posizione_datagrid = 0
        NomeProposta = ""
        Id_progetto = 0
        Tipo = ""
        numero = ""
        Id_transazione = 0
        Data_budget = ""
        Tipo_view = 0
        Id_view_budget = 0
        Id_conto = 0
        Id_gruppoMastro = 0
        ID_report = ""
        Id_fornitore = 0
        Valuta_sede = 0
        N_transizione = 0
        Id_progetto_archivio = 0
        Id_PropostaProgetto_archivio = 0
        Id_contributo = 0
        Contabilita_sede = False
        Id_sede = 0
        idInfoAmministrative = 0
        Id_banca = 0
        Id_personale = 0
        Id_team = 0
        Id_beneficiario = 0
        Id_linea_finanziatore = 0
        Variabile_passaggio = 0
        Variabile_passaggio1 = 0
        Sede_passaggio = 0
        Id_transferhq = 0
        NomeForm = ""
        Nome_Budget = ""
        Nome_Proposta = ""
        Stringa_passaggio = ""
        Id_livelli_piano = 0
        Id_busta = 0
        Tabella_buste = ""
        N_revisione = 0
        trovato = False
    End Sub
    Public Percorso_db As String
    Public NomeFolderTemp As String
    Public NomeFolderHq As String
    Public verofalso As Boolean
    Public Passo_attuale As Double
    Public Passi As Double

    Public Posizione_datagrid As Double
    Public Risultato_Data As Boolean
    Public Valore_Data As String
    Public NomeProposta As String
    Public Id_progetto As Double
    ''' <summary>
    ''' Declared without a type, so it is an Object and can hold a value of any type.
    ''' </summary>
    Public Tipo
    Public numero As String
    Public Id_transazione As Double
    Public Nome_tabella As String
    Public Data_budget As String
    ''' <summary>
    ''' Short limits the value to the range -32768 to 32767. The same applies to N_revisione.
    ''' </summary>
    Public Tipo_view As Short
    Public Id_view_budget As Double
    Public Id_conto As Double
    Public Id_gruppoMastro As Double
    Public ID_report As String
    Public NomeFileOrigine As String
    Public DirectoryDestinazione As String
    Public Id_fornitore As Double
    Public Valuta_sede As Double
    Public N_transizione As Double
    Public Id_progetto_archivio As Double
    Public Id_PropostaProgetto_archivio As Double
    Public Id_contributo As Double
    Public Contabilita_sede As Boolean
    Public Id_sedeglobale As Double
    Public Id_sedeglobalelocal As Double
    Public Id_sede As Double
    Public idInfoAmministrative As Double
    Public Id_banca As Double
    Public Id_personale As Double
    Public Id_team As Double
    Public Id_beneficiario As Double
    Public Id_linea_finanziatore As Double
    Public Variabile_passaggio As Double
    Public Variabile_passaggio1 As Double
    Public Sede_passaggio As Double
    Public Id_transferhq As Double
    Public NomeForm As String
    Public Nome_Budget As String
    Public Nome_Proposta As String
    Public C_sede_Aperta As Integer
    Public Stringa_passaggio As String
    Public Id_livelli_piano As Double
    Public Id_busta As Double
    Public Tabella_buste As String
    Public N_revisione As Short
    Public trovato As Boolean
    ''' <summary>
    ''' Shared scratch string. AccessProcessKill overwrites it with process names and sets it to ""
    ''' at the end, so any text stored here before that call is lost.
    ''' </summary>
    Public sql As String
    Public Val_Data As String
    Public VerSql As String
    Public DataDef As Date
    Public DataFineReport As DateTime
    Public DataPassaggioDistinta As DateTime

    Public Città_Db As String
    ''' <summary>
    ''' The bound in parentheses is the upper index, so DateContab has three elements (0 to 2) and
    ''' Array_date has thirteen (0 to 12).
    ''' </summary>
    Public DateContab(2) As String
    Public Array_date(12) As String
    Public C_Sezionale_Iva As Double
    Public C_fattura As Double
    ''' <summary>
    ''' Public counter used by NomeUtente and any other module without its own i. Each change to it
    ''' is seen by all of them.
    ''' </summary>
    Public i As Integer
    Public C_TipoIva As String
    Public S_C_licenza As String
    Public Passo_attuale1 As Double
    Public passi_attuale As Double
    Public Passi1 As Double
    Public varrtn As String
    Public Database_in_sql As Boolean
    Public Percorso_db_access As String

    ''' <summary>
    ''' Walks every running process and ends each one whose name matches MSACCESS*. ProcessName has
    ''' no .exe suffix. Under Option Compare Binary, Like is case-sensitive, so a lowercase name
    ''' would not match.
    ''' </summary>
    Public Sub AccessProcessKill()

        Dim iProc As System.Diagnostics.Process
        Dim sApp As String
        sApp = "MSACCESS*"   'Must be in Uppercase.
        Dim ProcessList() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcesses()
        For Each iProc In ProcessList
            sql = iProc.ProcessName.ToString

            If sql Like sApp Then
                ' Kill raises an exception if the process cannot be ended, for example when access
                ' is denied. Nothing here catches it, so the loop would stop and the later
                ' processes would not be checked.
                iProc.Kill()
            End If

        Next

        sql = ""

    End Sub


End Module
