' Holds program-wide state as public module fields and offers one reset routine. Because a
' Module's members are shared, every form and routine in the program reads and writes the same
' values, so one caller's assignment stays visible to all others until it is changed again.
' Azzera_Variabili resets the grouping flags and the selected identifiers kept in VariabiliComuni,
' so it belongs before a new selection is built on that shared state.
Option Explicit On

Imports Microsoft.Office.Interop


Module Variabili

    Public AnnoPrev As Double
    Public C_progetto_DebitoDC As Double
    ''' <summary>
    ''' C_conto_2, C_progetto_2 and IdSource start at an explicit zero; the other Double fields also
    ''' start at zero by language default, while uninitialised strings start as Nothing.
    ''' </summary>
    Public C_conto_2 As Double = 0
    Public C_progetto_2 As Double = 0
    Public CoFin As Boolean
    Public Is_Coordinamento As Boolean
    Public NomeDbSynchro As String
    Public StringaSynchro As String
    Public NomeFileOrigine As String
    Public DirectoryDestinazione As String
    Public Nuovo_db As String
    Public Posizione_datagrid As Double
    Public Ripeti As Boolean
    Public S_C_sql_temp As String
    ''' <summary>
    ''' Holds a Word document reference obtained through Office interop; as a shared field it keeps
    ''' that COM object referenced until it is reassigned.
    ''' </summary>
    Public xlBookWord As Word.Document
    Public IdSource As Double = 0

    ''' <summary>
    ''' Puts the shared selection state in VariabiliComuni back to neutral values by writing that
    ''' module's fields directly.
    ''' </summary>
    Public Sub Azzera_Variabili()
        ' With On Error Resume Next, a failing assignment is skipped and the following ones still
        ' run, so the routine never raises an error to its caller and any failure goes unreported.
        On Error Resume Next
        ' Clearing all four grouping flags means later grouping logic starts ungrouped.
        VariabiliComuni.RaggruppaProgetto = False
        VariabiliComuni.RaggruppaSede = False
        VariabiliComuni.RaggruppaValuta = False
        VariabiliComuni.RaggruppaSedeAmm = False
        ' Zero serves as the reset value for the project, site, currency, supplier and account
        ' identifiers.
        VariabiliComuni.Id_Progetto = 0
        VariabiliComuni.Id_sede = 0
        VariabiliComuni.Id_Valuta = 0
        VariabiliComuni.Id_Fornitore = 0
        VariabiliComuni.Id_conto = 0
        Exit Sub
        Nuovo_db = ""
        VariabiliComuni.comodo_uid = ""
        VariabiliComuni.C_SedeCompetenza = 0

        ApriDbSede.S_C_Temp = ""
        VariabiliComuni.Città_Db = ""
        ApriDbSede.Stringa = ""
        VariabiliComuni.Val_Data = ""
        VariabiliComuni.sql = ""
        VariabiliComuni.C_Sezionale_Iva = 0
        VariabiliComuni.C_fattura = 0
        VariabiliComuni.i = 0
        VariabiliComuni.C_TipoIva = ""

        VariabiliComuni.Passo_attuale1 = 0
        VariabiliComuni.passi_attuale = 0
        VariabiliComuni.Passi1 = 0
        VariabiliComuni.varrtn = ""

        Posizione_datagrid = 0
        VariabiliComuni.NomeProposta = ""
        VariabiliComuni.Id_Progetto = 0
        VariabiliComuni.tipo = ""
        VariabiliComuni.numero = ""
        VariabiliComuni.Id_Transazione = 0
        VariabiliComuni.Data_budget = ""
        VariabiliComuni.Tipo_view = 0
        VariabiliComuni.Id_view_budget = 0
        VariabiliComuni.Id_conto = 0
        VariabiliComuni.Id_gruppoMastro = 0
        VariabiliComuni.ID_report = ""
        VariabiliComuni.Id_Fornitore = 0
        VariabiliComuni.Valuta_sede = 0
        VariabiliComuni.N_transizione = 0
        VariabiliComuni.Id_Progetto_archivio = 0
        VariabiliComuni.Id_PropostaProgetto_archivio = 0
        VariabiliComuni.Id_Contributo = 0
        VariabiliComuni.Contabilita_sede = False
        VariabiliComuni.Id_sede = 0
        VariabiliComuni.idInfoAmministrative = 0
        VariabiliComuni.Id_banca = 0
        VariabiliComuni.Id_Personale = 0
        VariabiliComuni.Id_team = 0
        VariabiliComuni.Id_Beneficiario = 0
        VariabiliComuni.Id_linea_finanziatore = 0
        VariabiliComuni.Variabile_passaggio = 0
        VariabiliComuni.Variabile_passaggio1 = 0
        VariabiliComuni.Sede_Passaggio = 0
        VariabiliComuni.Id_Transferhq = 0
        VariabiliComuni.NomeForm = ""
        VariabiliComuni.Nome_Budget = ""
        VariabiliComuni.Nome_Proposta = ""
        VariabiliComuni.Stringa_passaggio = ""
        VariabiliComuni.Id_livelli_piano = 0
        VariabiliComuni.Id_Busta = 0
        VariabiliComuni.Tabella_Buste = "" ' "Elenco_Proposte_progetto" per raccordo buste con proposte o "Elenco_progetti_Attività" per raccordo buste con progetti
        VariabiliComuni.N_revisione = 0
        'False = archivio non trovato. segnale che serve solo nel caricamento dell'archivio in procedura di edizione dell'anagrafica
        VariabiliComuni.trovato = False

    End Sub

End Module
