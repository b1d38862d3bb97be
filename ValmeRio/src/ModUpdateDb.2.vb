' Registers a fixed list of table names and descriptions in ElencoTabelleFormSynchro, creates the
' PartitaDoppiaUsers table, copies Euro amounts into the rendiconto columns of partitadoppia, and
' renumbers the numerotransazionedc values of the current site's transfers. Every method builds
' its statement in the sql variable and runs it on the cn connection, neither of which is declared
' in these methods. CaricaTabelleSynchro feeds AggiungiTabelleSynchro one table at a time.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Reflection
Imports System.Data.SqlClient
Imports ADODB

Partial Module ModUpdateDb


    ''' <summary>
    ''' Sends one batch, IF NOT EXISTS followed by INSERT, so calling it again with the same name
    ''' adds no second row. Descr is stored in both the Descr and IT columns.
    ''' </summary>
    Public Sub AggiungiTabelleSynchro(NomeTabella As String, Descr As String)
        On Error GoTo errore
        ' Apostrophes are doubled for the SQL literal, so Dell'Area is sent as 'Dell''Area'.
        sql = "IF NOT EXISTS (Select NomeTabella from [ElencoTabelleFormSynchro] where NomeTabella = '" & Replace(NomeTabella, "'", "''") & "') "
        sql = sql & vbNewLine & " INSERT INTO [ElencoTabelleFormSynchro]   ([NomeTabella], [Descr], [IT]) "
        sql = sql & vbNewLine & " VALUES ('" & Replace(NomeTabella, "'", "''") & "','" & Replace(Descr, "'", "''") & "','" & Replace(Descr, "'", "''") & "')"
        cn.Execute(sql)
        Exit Sub
' After the message, Resume Next continues at the line after the failing one, which is Exit Sub
' when cn.Execute fails.
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Each call checks before it inserts, so rerunning this list only adds the names that are
    ''' missing. A failing entry shows a message, and the loop of calls still goes on to the next
    ''' name.
    ''' </summary>
    Public Sub CaricaTabelleSynchro()
        AggiungiTabelleSynchro("AreaBilOng", "Area Bilancio")
        AggiungiTabelleSynchro("AreaBilProgetti", "Area Bilancio per Progetti")
        AggiungiTabelleSynchro("AreeBilanci", "Aree Bilanci")
        AggiungiTabelleSynchro("AreeGeografiche", "Aree Geografiche")
        AggiungiTabelleSynchro("AreeGeograficheSede", "Aree Geografiche Sede")
        AggiungiTabelleSynchro("BilancioMastri", "Mastri dei Conti")
        AggiungiTabelleSynchro("BudgetRiepilogo", "Riepilogo Valori Budget")
        AggiungiTabelleSynchro("BustePagaLocoLocalCharges", "Local Charges Buste Paga Loco")
        AggiungiTabelleSynchro("cambi", "Cambi")
        AggiungiTabelleSynchro("CambiDiretti", "Cambi Diretti")
        AggiungiTabelleSynchro("CambiFissi", "Cambi Fissi")
        AggiungiTabelleSynchro("CambiInfoEuro", "Cambi InfoEuro")
        AggiungiTabelleSynchro("CambiUic", "Cambi Ufficiali Banca Centrale")
        AggiungiTabelleSynchro("CambiUn", "Cambi Un")
        AggiungiTabelleSynchro("Cespiti", "Cespiti")
        AggiungiTabelleSynchro("comuni", "Comuni")
        AggiungiTabelleSynchro("CondizioniPagamento", "Condizioni di Pagamento")
        AggiungiTabelleSynchro("contatti", "Debitori e Creditori")
        AggiungiTabelleSynchro("ContattiRaggruppa", "Debitori e Creditori - Raggruppamento codici")
        AggiungiTabelleSynchro("ContattiSedi", "Debitori e Creditori delle Sedi")
        AggiungiTabelleSynchro("Conti", "Budget Lines")
        AggiungiTabelleSynchro("ContiBadge", "Conti Badge")
        AggiungiTabelleSynchro("ContiDipendenze", "Elenco Conti delle Sedi")
        AggiungiTabelleSynchro("ContiForfait", "Conti Forfait")
        AggiungiTabelleSynchro("ContiOneriStruttura", "Conti Oneri Struttura")
        AggiungiTabelleSynchro("ControlloProceduraAcquisti", "Cespiti - Controllo Procedura Acquisti")
        AggiungiTabelleSynchro("datereport", "Date report")
        AggiungiTabelleSynchro("dizionario", "Dizionario")
        AggiungiTabelleSynchro("Elencocoordinamenti", "Elenco coordinamenti")
        AggiungiTabelleSynchro("elencosedi", "Elenco sedi")
        AggiungiTabelleSynchro("finanziatore", "finanziatore")
        AggiungiTabelleSynchro("funzione", "Funzione Staff")
        AggiungiTabelleSynchro("gruppicoge", "Piano dei Conti")
        AggiungiTabelleSynchro("info_amministrative", "Info amministrative")
        AggiungiTabelleSynchro("partitadoppiaCollegate", "Partita doppia - Fonte Inserimento")
        AggiungiTabelleSynchro("PartitaDoppiaRipartizioni", "Partita Doppia - Ripartizioni")
        AggiungiTabelleSynchro("ProgetiTipoSpesa", "Progeti Tipo di Spesa")
        AggiungiTabelleSynchro("progetti", "Progetti")
        AggiungiTabelleSynchro("progettiarchivio", "Progetti - Archivio")
        AggiungiTabelleSynchro("ProgettiDipendenze", "Progetti - Dipendenze")
        AggiungiTabelleSynchro("ProgettiReports", "Progetti - Reports")
        AggiungiTabelleSynchro("ProgettiSedi", "Progetti per Sedi")
        AggiungiTabelleSynchro("stati", "Stati")
        AggiungiTabelleSynchro("tipo_infoamministrative", "Info Amministrative - Tipo")
        AggiungiTabelleSynchro("transfershq", "Transfers")
        AggiungiTabelleSynchro("valute", "Valute")
        AggiungiTabelleSynchro("ZoneGeografiche", "Zone Geografiche")
    End Sub
    Private Sub CreaPD_users()
        ' Any error is ignored, including the one raised when the table already exists, so this
        ' can be called repeatedly.
        On Error Resume Next

        sql = " CREATE TABLE PartitaDoppiaUsers("
        sql = sql & vbNewLine & " ID int IDENTITY(1,1) NOT NULL,"
        sql = sql & vbNewLine & " AccessName nvarchar(255) NULL,"
        sql = sql & vbNewLine & " IdSede int NOT NULL,"
        sql = sql & vbNewLine & " NumeroTransazione int NULL,"
        sql = sql & vbNewLine & " DataCorr smalldatetime NULL,"
        ' Upd is NOT NULL and has no default, so every insert into this table must supply it.
        sql = sql & vbNewLine & " Upd bit NOT NULL"
        sql = sql & vbNewLine & " )"
        cn.Execute(sql)

    End Sub
    Public Sub AggiornaRendicontoEuro()
        On Error GoTo errore
errore:
        ' Only rows whose IsoValuta is 'Euro' and whose date is after the value from
        ' F_DataBilancio get eurodepositi as DareRendiconto and europrelievi as AvereRendiconto.
        ' That value is concatenated as is, so it must already be valid SQL text after the > sign.
        sql = "update partitadoppia set DareRendiconto = eurodepositi, AvereRendiconto= europrelievi where IsoValuta = 'Euro' and DataTransazione >  " & F_DataBilancio()
        cn.Execute(sql)



    End Sub
    ''' <summary>
    ''' Picks the current site's transfers with DCambio=0 whose numerotransazionedc already equals a
    ''' NumeroTransazione on the same IdSede1, and gives each one a new number.
    ''' </summary>
    Public Sub AggNumeroDC()
        On Error Resume Next

        sql = " SELECT  "
        sql = sql & vbNewLine & " ID"
        sql = sql & vbNewLine & " ,NumeroTransazione"
        sql = sql & vbNewLine & " ,numerotransazionedc"
        sql = sql & vbNewLine & " ,IdSede"
        sql = sql & vbNewLine & " ,IdSede1"
        sql = sql & vbNewLine & " ,idSedeLocale"
        sql = sql & vbNewLine & " FROM Transfershq"
        sql = sql & vbNewLine & " WHERE  "
        sql = sql & vbNewLine & " (IdSede1 =" & Id_SedeGlobale & " ) "
        sql = sql & vbNewLine & " AND (DCambio=0)"
        sql = sql & vbNewLine & " AND EXISTS"
        sql = sql & vbNewLine & "     (SELECT  NumeroTransazione"
        sql = sql & vbNewLine & "       FROM    Transfershq AS T"
        ' Unqualified Transfershq refers to the outer row. If outer row X has numerotransazionedc
        ' 57, X is chosen only when some row T with the same IdSede1 has NumeroTransazione 57.
        sql = sql & vbNewLine & "       WHERE  (IdSede1 =  Transfershq.IdSede1) "
        sql = sql & vbNewLine & "       AND (NumeroTransazione = Transfershq.numerotransazionedc))"

        With rrcd1

            ' A keyset cursor with pessimistic locking allows each row to be edited in place.
            ' Because errors are otherwise skipped silently, a failed Open is caught here to avoid
            ' looping over a closed recordset.
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Err.Number <> 0 Then Exit Sub
            Dim NumeroTransazione As Double
            While Not .EOF

                ' Whatever NumeroTransazione holds after this call is written to the row. The
                ' variable is declared outside the loop, so its value carries over from one row to
                ' the next.
                AggiornaProgressivoPrimaNota(NumeroTransazione)

                .Fields("numerotransazionedc").Value = NumeroTransazione
                ' Each row is saved before moving on, so rows processed before an error keep their
                ' new numbers.
                .Update()
                .MoveNext()
            End While
            .Close()

        End With
    End Sub


End Module
