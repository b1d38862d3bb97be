''' <summary>
''' Holds program-wide state in public module fields that any code can read or write, so a value set
''' in one place stays visible everywhere until it is overwritten. Azzera_Variabili sets a chosen
''' subset of these fields, plus two members of ApriDbSede, back to empty or zero. Fields it does
''' not name, such as the shared connection, dates, user and database names, keep their values
''' across a reset.
''' </summary>
Module variabili

    ''' <summary>
    ''' In a multi-name declaration each listed name takes the trailing type, so both names here are
    ''' String; the same holds for the other grouped declarations.
    ''' </summary>
    Public Nuovo_db, comodo_uid As String
    Public Data_fattura As System.DateTime
    Public C_SedeCompetenza As Double
    Public Città_Db, Val_Data, sql As String
    Public C_linea_finanziaria As Object
    Public C_Sezionale_Iva, C_fattura As Double
    Public i As Integer
    Public C_TipoIva As String
    Public C_linea_da_caricare As Double
    Public Passo_attuale1, passi_attuale, Passi1, id_stato As Double
    Public varrtn As String
    Public PerT As Object
    Public CondividiSedi, Ripeti As Boolean
    Public DataFineReport As System.DateTime
    Public C_progetto_1, C_conto_2, C_fornitore_2 As Double
    Public C_IdGruppo_2 As Double
    Public DataDef As System.DateTime
    Public UserName, NomeDataBaseDati As String
    Public Copia_dati As Boolean
    Public Id_Tipo As Double
    Public IdSource As Long
    Public NomePcOri As String
    Public NomeContabilità As String
    Public pathNAME As String
    Public ImportoConVirgola As String
    Public C_Stringa_sql As String
    ''' <summary>
    ''' Starts with this folder path; no code here changes it.
    ''' </summary>
    Public NomeFolderTemp As String = "C:\Coge\Files"
    Public NomeFolderHq As String
    Public verofalso As Boolean
    Public Passo_attuale As Double
    Public Passi As Double
    Public Posizione_datagrid As Double
    Public Risultato_Data As Boolean
    Public Valore_Data As String
    Public NomeProposta As String

    Public Id_progetto As Double
    Public Tipo As Object
    Public numero As String
    Public Id_transazione As Double
    Public Nome_tabella As String
    Public Data_budget As String
    Public Tipo_view As Int16
    Public Id_view_budget As Double
    Public Id_conto As Double
    Public Id_gruppoMastro As Double
    Public ID_report As String
    Public NomeFileOrigine As String
    Public DirectoryDestinazione As String
    Public Id_fornitore As Double
    Public Valuta_sede As Double
    Public N_transizione, Id_progetto_archivio, Id_PropostaProgetto_archivio, Id_contributo As Double
    Public Contabilita_sede As Boolean
    Public Id_sedeglobale As Double
    Public Id_sedeglobalelocal As Double
    Public Id_sede As Double
    Public idInfoAmministrative As Double
    Public Id_banca As Double
    Public Id_personale As Double
    Public Id_team, Id_beneficiario As Double
    Public Id_linea_finanziatore As Double
    Public Variabile_passaggio, Variabile_passaggio1, Sede_passaggio, Id_transferhq As Double
    Public NomeForm As String
    Public Nome_Budget As String
    Public Nome_Proposta As String
    Public C_sede_Aperta As Int32
    Public Stringa_passaggio As String
    Public Id_livelli_piano As Double
    ''' <summary>
    ''' New creates one ADODB.Connection object when the module is first initialized; every caller
    ''' shares it, and the reset leaves it alone.
    ''' </summary>
    Public cnsede As New ADODB.Connection
    Public Id_busta As Double
    Public N_revisione As Int16
    Public Tabella_buste As String
    Public trovato As Boolean
    Public Database_in_sql As Boolean
    ''' <summary>
    ''' Upper bound 12 gives thirteen elements, indices 0 through 12.
    ''' </summary>
    Public Array_date(12) As String
    Public Percorso_db_access, Percorso_db As String

    Public Sub Azzera_Variabili()
        ' With Resume Next a failing assignment, for example on an ApriDbSede member, is skipped
        ' and the remaining resets still run, so a partial failure raises no error to the caller.
        On Error Resume Next

        Nuovo_db = "" : comodo_uid = ""
        C_SedeCompetenza = 0 : ApriDbSede.S_C_Temp = "" : Città_Db = "" : ApriDbSede.Stringa = "" : Val_Data = "" : sql = ""
        C_Sezionale_Iva = 0 : C_fattura = 0 : i = 0 : C_TipoIva = "" : Passo_attuale1 = 0
        passi_attuale = 0 : Passi1 = 0 : varrtn = ""
        Posizione_datagrid = 0
        ' Tipo is declared Object, so after this it holds an empty String rather than Nothing.
        NomeProposta = "" : Id_progetto = 0 : Tipo = "" : numero = "" : Id_transazione = 0 : Data_budget = ""
        Tipo_view = 0 : Id_view_budget = 0 : Id_conto = 0 : Id_gruppoMastro = 0 : ID_report = ""
        Id_fornitore = 0
        Valuta_sede = 0 : N_transizione = 0 : Id_progetto_archivio = 0 : Id_PropostaProgetto_archivio = 0 : Id_contributo = 0
        Contabilita_sede = False : Id_sede = 0 : idInfoAmministrative = 0 : Id_banca = 0
        Id_personale = 0 : Id_team = 0 : Id_beneficiario = 0 : Id_linea_finanziatore = 0
        Variabile_passaggio = 0 : Variabile_passaggio1 = 0 : Sede_passaggio = 0 : Id_transferhq = 0
        ' trovato ends False; Id_sedeglobale, Id_sedeglobalelocal, C_sede_Aperta, Database_in_sql
        ' and the Percorso paths are not reset here.
        NomeForm = "" : Nome_Budget = "" : Nome_Proposta = "" : Stringa_passaggio = "" : Id_livelli_piano = 0 : Id_busta = 0 : Tabella_buste = "" : N_revisione = 0 : trovato = False

    End Sub

End Module
