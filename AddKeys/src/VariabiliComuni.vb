''' <summary>
''' Holds process-wide state as public module fields that any code in the project can read or change
''' without qualifying the name: many Id_ and C_ numeric fields, table and database names, paths,
''' flags, counters, SQL text, mail settings and Word automation objects. Module members are shared,
''' so each field exists once, and a value set in one place stays visible everywhere until it is
''' overwritten. No field has accessors or validation, and apart from the declared defaults nothing
''' sets them, so code must assign what it needs before reading it.
''' </summary>
Module VariabiliComuni
    Public Escluso As Boolean
    ''' <summary>
    ''' String fields start as empty strings, never Nothing. Numeric, Boolean and Date fields start
    ''' at 0, False and the Date default.
    ''' </summary>
    Public Percorso_Fatture As String = ""
    Public tipo As String = ""
    Public Db_mdb As String = ""
    Public ErrOpen As Boolean
    ''' <summary>
    ''' One As clause covering several names gives each name that type, so both are Double; the same
    ''' holds for the rr group and the later grouped declarations.
    ''' </summary>
    Public Id_percipienti, id_PercipientiPagamento As Double
    Public Data_budget As String = ""
    Public rr, rrA, rrB, rrD, rrc As Integer
    Public Correzione_Guidata As Boolean
    Public Tipo_view As Short
    Public Id_view_budget As Double
    Public NomeApp As String = ""
    Public NomeTabella As String = ""
    Public NomeTabellaPrevisionale As String = ""
    Public NomeTabellaRate As String = ""
    Public NomeTableTemp As String = ""
    Public NomeTemp As String = ""
    Public Copia_dati As Boolean
    Public Id_Area As Double
    Public Id_Corrispondente As Double
    Public NomeTempTestaFattura As String = ""
    Public NomeTempFattura As String = ""
    Public NomeTempTotali As String = ""
    ''' <summary>
    ''' Declared without bounds, this array stays Nothing until it is ReDim'd or assigned; the same
    ''' is true of ArrReg and P_arrConto.
    ''' </summary>
    Public StringaImportPd() As String
    Public Trovata As Boolean
    Public Nomebudget As String = ""
    Public Id_Cliente As Double
    Public NomeContabilità As String = ""
    Public Contabilita_sede As Boolean
    Public NomeDataBaseDati As String = ""
    Public Id_Sponsor As Double
    Public ID_Benefattore As Double
    Public Nome_tabella As String = ""
    Public NomeForm As String = ""
    Public Nome_Proposta As String = ""
    Public Nome_Budget As String = ""
    ''' <summary>
    ''' Any procedure that uses i without declaring a local of its own shares this single counter,
    ''' so loops that nest or call each other while using it overwrite one another's value.
    ''' </summary>
    Public i As Integer
    Public Controlla_Buste_Paga_loco As Boolean
    ''' <summary>
    ''' The number in parentheses is the highest index, so this array holds 13 strings (0 to 12) and
    ''' DateContab holds 3 dates.
    ''' </summary>
    Public Array_date(12) As String
    Public DateContab(2) As DateTime
    Public Replicate As Boolean
    Public BudgetTutto As Boolean
    Public iTries As Integer
    Public CondividiSedi As Boolean
    Public RaggruppaSede As Boolean
    Public RaggruppaSedeAmm As Boolean
    Public RaggruppaProgetto As Boolean
    Public RaggruppaValuta As Boolean
    Public Valuta_sede As Double
    Public Percorso_db_access As String = ""
    Public Percorso_db_sql As String = ""
    Public CorreggiBusta As Boolean
    Public Database_in_sql As Boolean
    Public NomePcOri As String = ""
    Public UserName As String = ""
    Public Spuntati As Boolean
    Public NomeFolderHq As String = ""
    Public NomeFolderT As String = ""
    Public NomeProposta As String = ""
    Public NomeUtenteMail As String = ""
    Public NomeSmtpMail As String = ""
    Public PasswordMail As String = ""
    Public N_transizione As Double

    Public ImportoConVirgola As String = ""
    Public InfoEuro As Boolean
    Public AnnoDich As Short

    Public Data_fattura As Date
    Public ScadenziarioYN As Boolean
    Public ScadenziarioTemp As Boolean
    ''' <summary>
    ''' This is the only string field with a non-empty default; it keeps that folder path until code
    ''' reassigns it.
    ''' </summary>
    Public NomeFolderTemp As String = "C:\Coge\Files"
    Public ContoInizio As String = ""
    Public ContoFine As String = ""
    Public Risultato_Data As Boolean
    Public Mensile As Boolean
    Public DataRep As Boolean
    Public DataFat As Boolean
    Public DataDef As Date
    Public DataArchivia As Date
    Public DataPassaggioDistinta As Date
    Public Val_Data As String = ""

    Public P_Badge As String = ""
    Public P_BadgeOri As String = ""
    Public N_Badge As String = ""
    Public ValoreAdodc As Integer

    Public Passi As Double
    Public passi_attuale As Double
    Public varrtn As String = ""
    Public Odbc_Sede_Centrale As String = ""
    Public Percorso_db As String = ""
    Public Città_Db As String = ""
    Public NewDataBaseLoco As String = ""
    ''' <summary>
    ''' These Word interop fields are Nothing until assigned, and the project must reference the
    ''' Word interop assembly to compile.
    ''' </summary>
    Public objText As Microsoft.Office.Interop.Word.Paragraph
    Public objWord As Microsoft.Office.Interop.Word.Application
    Public rngRange As Microsoft.Office.Interop.Word.Range
    Public ArrReg() As Integer
    Public NumArr As Integer
    Public Id_StringaFiltro As String = ""
    Public Id_Contributo As Double

    Public ID_report As String = ""

    Public C_Stringa_sql As String = ""
    Public pathNAME As String = ""
    Public Id_ContoImport As Double
    Public Id_ProgettoImport As Double

    Public F_InValuta As Boolean 'Serve per ricostruire l'importo in Valuta a partire dall'importo in Euro
    Public If_Fattura As Double
    Public ImportoDiffCambi As Double
    Public P_arrConto() As Double
    ''' <summary>
    ''' Declared As Object, so member calls on it are late-bound and checked only at run time.
    ''' </summary>
    Public PerT As Object
    Public verofalso As Boolean

    Public Id_Progetto As Double
    Public Id_Progetto_archivio As Double
    Public Id_PropostaProgetto_archivio As Double

    Public DataFineReport As Date

    ''' <summary>
    ''' Identifier types are mixed: this field and a few others are Integer while most are Double,
    ''' so storing a Double here needs a conversion that rounds and fails outside the Integer range.
    ''' </summary>
    Public Id_Acquisto As Integer
    Public Id_AcquistoPagamento As Integer
    Public Id_Distinta As Double
    Public Id_ConInfo As Double
    Public Id_Nota As Double
    Public Data_Nota As Date
    Public NoteDiDebito As Boolean

    Public Id_Impegno As Double
    Public C_fattura As Double
    Public C_fornitore_2 As Double
    Public Id_Contatto As Double
    Public Id_Contatto_1 As Double

    Public Tabella_Buste As String = ""
    Public Tabella_Percipienti As String = ""
    Public Id_BustaPagamento As Integer
    Public Id_Badge As Double
    Public Id_Cespite As Double

    Public F_sede As Double
    Public C_Sede_Aperta As Double
    Public Id_Sede_Aperta As Integer

    Public Id_SedeAmm As Double
    Public Id_SedeComp As Double
    Public Id_SedeCompetenza As Double

    Public Id_Mutuo As Integer

    Public N_riga As Double
    Public N_revisione As Short

    Public CC_Ordine As Double
    Public CC_bolla As Double

    Public C_linea_da_caricare As Double
    Public C_ContoDebitoDC As Double
    Public C_ContattoDebitoDC As Double

    Public C_linea_finanziaria As Double
    Public C_Sezionale_Iva As Double

    Public C_rig As Integer
    Public Reof As Integer

    Public Id_Donatore As Double
    Public Id_Donazione As Double
    Public Id_DonazioneRicevuta As Double

    Public C_SedeCompetenza As Double
    Public C_SedeCompetenzaDebitoDC As Double

    Public Id_Dipendenza As Double
    Public Id_Scelta As Double
    Public Id_Fornitore As Double
    Public Id_Personale As Double
    Public Id_Tipo As Double
    Public Id_Beneficiario As Double
    Public Id_banca As Double
    Public Id_ContoBanca As Double
    Public Id_Busta As Double
    ''' <summary>
    ''' VB names are case-insensitive, so a local named sql in any procedure hides this field; sql,
    ''' sql1 and Sql2 are three separate fields.
    ''' </summary>
    Public sql As String = ""
    Public sql1 As String = ""
    Public NomeControl As String = ""

    Public Passo_attuale As Double
    Public Passo_attuale1 As Double
    Public Id_Anno As Integer

    Public Id_sede As Double
    Public Id_team As Double

    Public Variabile_passaggio, Variabile_passaggio1 As Double
    Public Stringa_passaggio As String = ""

    Public Sql2 As String = ""

    Public Id_FiltraP, Id_FiltraA, Id_FiltraC, Id_FiltraV, Id_FiltraI As Double

    Public Id_Valuta As Double

    Public Id_conto As Double
    Public Id_Debito As Double
    Public Id_gruppoMastro As Double
    Public Id_linea_finanziatore As Double
    Public idInfoAmministrative As Double

    Public Id_Mail As Double
    Public Id_Stato As Double
    Public Id_Transazione As Double
    ''' <summary>
    ''' Id_Transazione and Id_Transizione differ by one letter and are separate fields, so a value
    ''' stored in one is not seen through the other.
    ''' </summary>
    Public Id_Transizione As Double

    Public IdSedeAreaGeo As Double

    Public Id_livelli_piano As Double

    Public C_SedeAmmDebitoDC As Double
    Public C_ValutaDC As Double

    Public C_TipoIva As String = ""
    Public P_Inizio As Double
    Public P_Fine As Double
    Public P_Arr As Double

    Public Sede_Passaggio As Double

    Public Id_Transferhq As Double
    Public Id_VersioneOffice As Integer
    Public Passi1 As Double

    Public comodo_uid As String = ""
    Public numero As String = ""

    'videorisoluzione
    Public VideoLargo As Integer
    Public VideoAlto As Integer

    Public trovato As Boolean

    ''' <summary>
    ''' Both start as empty strings, so concatenating them into a command before they are set adds
    ''' no text.
    ''' </summary>
    Public StringaBeginTrans As String = ""
    Public StringaCommitTrans As String = ""
End Module
