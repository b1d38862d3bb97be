''' <summary>
''' Holds the program's shared state as public module fields, which any code in the project can read
''' and write without qualification. Ids are mostly Doubles starting at zero, names and paths are
''' strings starting empty or at fixed folders, and flags are Booleans starting False.
''' TrasformaSede, for instance, builds its statements in sql from here. A value set by one routine
''' stays until another overwrites it, so the order of calls decides what each reader sees.
''' </summary>
Module VariabiliComuni

    ''' <summary>
    ''' AnnoDich is a Short, so it holds values only up to 32767. Assigning a larger Integer to it
    ''' throws an overflow.
    ''' </summary>
    Public AnnoDich As Short = 0
    ''' <summary>
    ''' Array_date(12) declares bounds 0 to 12, which is thirteen strings, so indices 1 to 12 all
    ''' fit with index 0 spare. Each element starts as Nothing rather than an empty string.
    ''' </summary>
    Public Array_date(12) As String
    Public BudgetTutto As Boolean
    ''' <summary>
    ''' Ids here are Doubles, which match the Double parameters of Trasferisci_sede, so they can be
    ''' passed to it ByRef directly. Zero is their starting value until a routine assigns one.
    ''' </summary>
    Public C_ContattoDebitoDC As Double = 0
    Public C_ContoDebitoDC As Double = 0
    Public C_fattura As Double = 0
    Public C_fornitore_2 As Double = 0
    Public C_linea_da_caricare As Double = 0
    Public C_linea_finanziaria As Double = 0
    ''' <summary>
    ''' C_rig is an Integer, unlike the Double ids around it. Converting a Double into it with CInt
    ''' rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Public C_rig As Integer = 0
    Public Reof As Integer = 0
    ''' <summary>
    ''' C_Sede_Aperta is a Double while Id_Sede_Aperta is an Integer, so copying a value from the
    ''' first into the second goes through a Double-to-Integer conversion with the same rounding.
    ''' </summary>
    Public C_Sede_Aperta As Double = 0
    Public C_SedeAmmDebitoDC As Double = 0
    Public C_SedeCompetenza As Double = 0
    Public C_SedeCompetenzaDebitoDC As Double = 0
    Public C_Sezionale_Iva As Double = 0

    Public C_Stringa_sql As String = ""
    Public C_TipoIva As String = ""
    Public C_ValutaDC As Double = 0
    Public CC_bolla As Double = 0
    Public CC_Ordine As Double = 0
    Public comodo_uid As String = ""
    Public CondividiSedi As Boolean
    Public Contabilita_sede As Boolean
    Public ContoFine As String = ""
    Public ContoInizio As String = ""
    Public Controlla_Buste_Paga_loco As Boolean
    Public Copia_dati As Boolean
    Public CorreggiBusta As Boolean
    Public Correzione_Guidata As Boolean
    Public Città_Db As String = ""
    Public Data_budget As String = ""
    ''' <summary>
    ''' Date fields without an initializer start at the default value of Date, not at the current
    ''' day.
    ''' </summary>
    Public Data_fattura As Date
    Public Data_Nota As Date
    Public DataArchivia As Date
    Public Database_in_sql As Boolean
    Public DataDef As Date
    Public DataFat As Boolean
    Public DataFineReport As Date
    Public DataPassaggioDistinta As Date
    Public DataRep As Boolean
    ''' <summary>
    ''' DateContab(2) holds three dates, at indices 0 to 2.
    ''' </summary>
    Public DateContab(2) As Date
    Public Db_mdb As String = ""
    Public UsaDataFat As Boolean
    Public ErrOpen As Boolean
    Public Escluso As Boolean
    Public F_FiltraInroiti As Boolean
    Public F_InValuta As Boolean
    Public F_sede As Double = 0
    Public i As Integer = 0
    Public IsDbShared As Boolean
    Public Id_Acquisto As Integer = 0
    Public Id_AcquistoPagamento As Integer = 0
    Public Id_Anno As Integer = 0
    Public Id_Area As Double = 0
    Public Id_Badge As Double = 0
    Public Id_banca As Double = 0
    Public ID_Benefattore As Double = 0
    Public Id_Beneficiario As Double = 0
    Public Id_Busta As Double = 0
    Public Id_BustaPagamento As Integer = 0
    Public Id_Cespite As Double = 0
    Public Id_Cliente As Double = 0
    Public Id_ConInfo As Double = 0
    Public Id_Contatto As Double = 0
    Public Id_Contatto_1 As Double = 0
    Public Id_conto As Double = 0
    Public Id_ContoBanca As Double = 0
    Public Id_ContoImport As Double = 0
    Public Id_Contributo As Double = 0
    Public Id_Corrispondente As Double = 0
    Public Id_Debito As Double = 0
    Public Id_Dipendenza As Double = 0
    Public Id_Distinta As Double = 0
    Public Id_Donatore As Double = 0
    Public Id_Donazione As Double = 0
    Public Id_DonazioneRicevuta As Double = 0
    Public Id_FiltraA As Double = 0
    Public Id_FiltraC As Double = 0
    Public Id_FiltraI As Double = 0
    Public Id_FiltraP As Double = 0
    Public Id_FiltraV As Double = 0
    Public Id_Fornitore As Double = 0
    Public Id_gruppoMastro As Double = 0
    Public Id_Impegno As Double = 0
    Public Id_linea_finanziatore As Double = 0
    Public Id_livelli_piano As Double = 0
    Public Id_Mail As Double = 0
    Public Id_Mutuo As Integer = 0
    ''' <summary>
    ''' Id_NomeD has no initializer, unlike most strings here, so it is Nothing until set. Calling a
    ''' string method on it before assignment throws, and the same holds for NomeArchivio and
    ''' Str_Filtri.
    ''' </summary>
    Public Id_NomeD As String
    Public Id_Nota As Double = 0
    Public Id_percipienti As Double = 0
    Public id_PercipientiPagamento As Double = 0
    Public Id_Personale As Double = 0
    Public Id_Progetto As Double = 0
    Public Id_Progetto_archivio As Double = 0
    Public Id_ProgettoImport As Double = 0
    Public Id_PropostaProgetto_archivio As Double = 0
    Public ID_report As String = ""
    Public Id_Scelta As Double = 0
    Public Id_sede As Double = 0
    Public Id_Sede_Aperta As Integer = 0
    Public Id_SedeAmm As Double = 0
    Public Id_SedeComp As Double = 0
    Public Id_SedeCompetenza As Double = 0
    Public Id_Sponsor As Double = 0
    Public Id_Stato As Double = 0
    Public Id_StringaFiltro As String = ""
    Public Id_team As Double = 0
    Public Id_Tipo As Double = 0
    Public Id_Transazione As Double = 0
    Public Id_Transferhq As Double = 0
    Public Id_Transizione As Double = 0
    Public Id_Valuta As Double = 0
    Public Id_VersioneOffice As Integer
    Public Id_view_budget As Double = 0
    Public idInfoAmministrative As Double = 0
    Public IdSedeAreaGeo As Double = 0
    Public If_Fattura As Double = 0
    Public ImportoConVirgola As String = ""
    Public ImportoDiffCambi As Double
    Public InfoEuro As Boolean
    Public iTries As Integer = 0
    Public Mensile As Boolean
    Public N_Badge As String = ""
    Public N_revisione As Short = 0
    Public N_riga As Double = 0
    Public N_transizione As Double = 0
    Public NewDataBaseLoco As String = ""
    Public Nome_Budget As String = ""
    Public Nome_Proposta As String = ""
    Public Nome_tabella As String = ""
    Public NomeApp As String = ""
    Public Nomebudget As String = ""
    Public NomeContabilità As String = ""
    Public NomeControl As String = ""
    Public NomeDataBaseDati As String = ""
    ''' <summary>
    ''' NomeDirectoryDati and NomeFolderTemp start as fixed paths, with the second under the first.
    ''' Changing the first does not update the second, because each is a separate string.
    ''' </summary>
    Public NomeDirectoryDati As String = "C:\Coge"
    Public NomeFolderHq As String = ""
    Public NomeFolderT As String = ""
    Public NomeFolderTemp As String = "C:\Coge\Files"
    Public NomeForm As String = ""
    Public NomePcOri As String = ""
    Public NomeProposta As String = ""
    Public NomeSmtpMail As String = ""
    Public NomeTabella As String = ""
    Public NomeTabellaPrevisionale As String = ""
    Public NomeTabellaRate As String = ""
    Public NomeTableTemp As String = ""
    Public NomeTemp As String = ""
    Public NomeTempFattura As String = ""
    Public NomeTempTestaFattura As String = ""
    Public NomeTempTotali As String = ""
    Public NomeUtenteMail As String = ""
    Public NomeArchivio As String
    Public NoteDiDebito As Boolean
    Public NumArr As Integer = 0
    Public numero As String = ""
    Public Odbc_Sede_Centrale As String = ""
    ''' <summary>
    ''' The Word interop references objText, objWord and rngRange are Nothing until a routine
    ''' assigns them. As shared fields, they hold a single Word application and range for the whole
    ''' process.
    ''' </summary>
    Public objText As Microsoft.Office.Interop.Word.Paragraph
    Public objWord As Microsoft.Office.Interop.Word.Application
    Public P_Arr As Double = 0
    Public P_Badge As String = ""
    Public P_BadgeOri As String = ""
    Public P_Estero As Boolean
    Public P_euro As Boolean
    ''' <summary>
    ''' P_arrConto is declared without bounds, so it is Nothing until a ReDim. Indexing it before
    ''' that throws a NullReferenceException.
    ''' </summary>
    Public P_arrConto() As Double
    Public P_Fine As Double = 0
    Public P_Inizio As Double = 0
    Public P_Ita As Boolean
    Public P_Sepa As Boolean
    Public PasswordMail As String = ""
    Public pathNAME As String = ""
    ''' <summary>
    ''' PerT is typed Object, so member calls on it are late bound and resolved only at run time.
    ''' </summary>
    Public PerT As Object
    Public Percorso_db As String = ""
    Public Percorso_db_access As String = ""
    Public Percorso_db_sql As String = ""
    Public Percorso_Fatture As String = ""
    Public Passi As Double = 0
    Public passi_attuale As Double = 0
    Public Passi1 As Double = 0
    Public Passo_attuale As Double = 0
    Public Passo_attuale1 As Double = 0
    Public RaggruppaProgetto As Boolean
    Public RaggruppaSede As Boolean
    Public RaggruppaSedeAmm As Boolean
    Public RaggruppaValuta As Boolean
    Public Replicate As Boolean
    Public Risultato_Data As Boolean
    Public rngRange As Microsoft.Office.Interop.Word.Range
    Public rr As Integer = 0
    Public rrA As Integer = 0
    Public rrB As Integer = 0
    Public rrc As Integer = 0
    Public rrD As Integer = 0
    Public ScadenziarioYN As Boolean
    Public ScadenziarioTemp As Boolean
    Public Sede_Passaggio As Double = 0
    ''' <summary>
    ''' sql is the shared buffer that TrasformaSede fills before each update it runs on cn, all in
    ''' one transaction. Any routine run between building and executing a statement that also
    ''' writes sql would replace the text.
    ''' </summary>
    Public sql As String = ""
    ''' <summary>
    ''' VB identifiers ignore case, so Sql2 here is the same name as sql2 elsewhere. A local
    ''' variable named sql, sql1 or Sql2 inside a routine would hide these shared buffers for that
    ''' routine.
    ''' </summary>
    Public sql1 As String = ""
    Public Sql2 As String = ""
    Public Spuntati As Boolean
    Public Stato_Db As String = ""
    Public StringaBeginTrans As String = ""
    Public StringaCommitTrans As String = ""
    ''' <summary>
    ''' StringaImportPd, like P_arrConto and ArrReg, has no bounds and stays Nothing until a ReDim
    ''' sizes it.
    ''' </summary>
    Public StringaImportPd() As String
    Public Stringa_passaggio As String = ""
    Public Str_Filtri As String
    Public Tabella_Buste As String = ""
    Public Tabella_Percipienti As String = ""
    Public Trovata As Boolean
    Public trovato As Boolean
    Public tipo As String = ""
    Public Tipo_view As Short = 0
    Public UserName As String = ""
    Public Val_Data As String = ""
    Public ValoreAdodc As Integer = 0
    ''' <summary>
    ''' ArrReg holds Integers rather than Doubles, so ids stored in it go through the same rounding
    ''' conversion as C_rig.
    ''' </summary>
    Public ArrReg() As Integer
    Public verofalso As Boolean
    Public Valuta_sede As Double = 0
    Public VideoAlto As Integer = 0
    Public VideoLargo As Integer = 0
    Public Variabile_passaggio As Double = 0
    Public Variabile_passaggio1 As Double = 0
    Public varrtn As String = ""

End Module
