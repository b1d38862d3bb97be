' Copies rows from six project tables into same-named tables in the database named by
' NomeArchivio, using one INSERT ... SELECT statement per table. Each statement is built in the
' shared module variable sql. It is finished with the text S_Da returns for that table and its
' first column, preceded by a call to Accendi with the table name, and run through
' F_EseguiSpExportArc. A False result or a runtime error sets the shared flag ErrArchivia to True,
' and the sub moves on to the next table, so one failed copy does not stop the rest. The sub never
' clears ErrArchivia, so an early failure is still reported after later tables succeed.
Imports System.Data.SqlClient
Partial Module EsportaInArchivio1

    ''' <summary>
    ''' Takes no arguments and returns nothing. It reads NomeArchivio, overwrites sql once per
    ''' table, and reports trouble only by setting ErrArchivia.
    ''' </summary>
    Public Sub EsportaArchivio6()
        ' Any runtime error raised while building or running a statement jumps to errore, which
        ' reports it and resumes, so an exception never propagates from this sub to the caller.
        On Error GoTo errore

        ' The target is named by its three-part name in the archive database's dbo schema. With
        ' NomeArchivio = "Archivio", this line yields Insert into
        ' [Archivio].[dbo].[ProgettiDettaglioImmobilizzi](. Each piece is joined with vbCrLf so
        ' the finished statement stays readable when it appears in the error message box.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProgettiDettaglioImmobilizzi]("
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [DescrizioneAttività],"
        sql = sql & vbCrLf & "   [StartDate],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [IdPagamento],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [QuantitaBudget] ,"
        sql = sql & vbCrLf & "   [PrezzoBudget],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [PrezzoALavoro],"
        sql = sql & vbCrLf & "   [Notes],"
        sql = sql & vbCrLf & "   [IdRisorsa],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [idSede]"
        ' The select list repeats the insert list in the same order. INSERT ... SELECT pairs
        ' columns by position, not by name, so adding, removing or moving a column on only one
        ' side would put values in the wrong column or make the column counts disagree.
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [DescrizioneAttività],"
        sql = sql & vbCrLf & "   [StartDate],"
        sql = sql & vbCrLf & "   [IdConto],"
        sql = sql & vbCrLf & "   [IdPagamento],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [QuantitaBudget] ,"
        sql = sql & vbCrLf & "   [PrezzoBudget],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [PrezzoALavoro],"
        sql = sql & vbCrLf & "   [Notes],"
        sql = sql & vbCrLf & "   [IdRisorsa],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [idSede]"
        ' S_Da receives the source table and the name of its first copied column: "IdAutonumber"
        ' here, "Id" for the tables whose first column is Id. Its text follows the select list
        ' directly, so it has to supply the FROM part that names where the rows come from.
        sql = sql & vbCrLf & S_Da("ProgettiDettaglioImmobilizzi", "IdAutonumber")

        ' Accendi is called with the same table name just before each statement runs. Every block
        ' keeps this call-then-execute order.
        Accendi("ProgettiDettaglioImmobilizzi")
        ' A False return is reported differently from a raised error. It only sets ErrArchivia,
        ' shows no message box, and the sub goes straight on to the next table.
        If F_EseguiSpExportArc(sql) = False Then
            ErrArchivia = True
        End If

        ' Same build-and-run pattern for ProgettiDettaglioImmobilizziPagamenti. Here the first
        ' column, and the key given to S_Da, is Id rather than IdAutoNumber.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProgettiDettaglioImmobilizziPagamenti]("
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdDebito],"
        sql = sql & vbCrLf & "   [Idconto],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [Pagato] ,"
        sql = sql & vbCrLf & "   [DataPagato],"
        sql = sql & vbCrLf & "   [ImportoPagato],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [idsede]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdDebito],"
        sql = sql & vbCrLf & "   [Idconto],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [Pagato] ,"
        sql = sql & vbCrLf & "   [DataPagato],"
        sql = sql & vbCrLf & "   [ImportoPagato],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [idsede]"
        ' The table name appears three times: in the insert target, in this S_Da call and in the
        ' Accendi call below. Renaming the table means changing all three together.
        sql = sql & vbCrLf & S_Da("ProgettiDettaglioImmobilizziPagamenti", "Id")

        Accendi("ProgettiDettaglioImmobilizziPagamenti")
        If F_EseguiSpExportArc(sql) = False Then
            ErrArchivia = True
        End If

        ' progettiLotti copies only five columns, but the insert and select lists must still match
        ' one for one.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[progettiLotti]("
        sql = sql & vbCrLf & "   [Id],"
        sql = sql & vbCrLf & "   [Idprogetto],"
        sql = sql & vbCrLf & "   [IdLotto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [Id],"
        sql = sql & vbCrLf & "   [Idprogetto],"
        sql = sql & vbCrLf & "   [IdLotto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("progettiLotti", "Id")

        Accendi("progettiLotti")
        If F_EseguiSpExportArc(sql) = False Then
            ErrArchivia = True
        End If

        ' This table name and some of its column names contain an accented letter. The same
        ' spelling must be kept in the bracketed target, in S_Da and in Accendi so that all three
        ' refer to the same table.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProgettiProposta_AttivitàBudget]("
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [DescrizioneAttività],"
        sql = sql & vbCrLf & "   [StartDate],"
        sql = sql & vbCrLf & "   [EndDate],"
        sql = sql & vbCrLf & "   [Notes],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [dettagliAttività],"
        sql = sql & vbCrLf & "   [Indicatori],"
        sql = sql & vbCrLf & "   [FontiVerifica],"
        sql = sql & vbCrLf & "   [CondizioniEsterne],"
        sql = sql & vbCrLf & "   [IdPropostaAutoNumber]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [DescrizioneAttività],"
        sql = sql & vbCrLf & "   [StartDate],"
        sql = sql & vbCrLf & "   [EndDate],"
        sql = sql & vbCrLf & "   [Notes],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [dettagliAttività],"
        sql = sql & vbCrLf & "   [Indicatori],"
        sql = sql & vbCrLf & "   [FontiVerifica],"
        sql = sql & vbCrLf & "   [CondizioniEsterne],"
        sql = sql & vbCrLf & "   [IdPropostaAutoNumber]"
        sql = sql & vbCrLf & S_Da("ProgettiProposta_AttivitàBudget", "IdAutonumber")

        Accendi("ProgettiProposta_AttivitàBudget")
        If F_EseguiSpExportArc(sql) = False Then
            ErrArchivia = True
        End If

        ' Progettiproposte has the longest lists, 30 columns on each side. A column added to one
        ' list and not the other makes the statement fail, and through the handler that only sets
        ' ErrArchivia and moves on.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[Progettiproposte]("
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [idFinanziatore],"
        sql = sql & vbCrLf & "   [Type] ,"
        sql = sql & vbCrLf & "   [Number],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [TitoloBreve],"
        sql = sql & vbCrLf & "   [IdDatePresentazione],"
        sql = sql & vbCrLf & "   [IdDateContratto],"
        sql = sql & vbCrLf & "   [IdDateStart],"
        sql = sql & vbCrLf & "   [IdDateEnd],"
        sql = sql & vbCrLf & "   [ProjectLocation],"
        sql = sql & vbCrLf & "   [KindOfProject],"
        sql = sql & vbCrLf & "   [Mese1],"
        sql = sql & vbCrLf & "   [Mese2],"
        sql = sql & vbCrLf & "   [Mese3],"
        sql = sql & vbCrLf & "   [Mese4],"
        sql = sql & vbCrLf & "   [Report],"
        sql = sql & vbCrLf & "   [PrimoReport],"
        sql = sql & vbCrLf & "   [IdValutaReport],"
        sql = sql & vbCrLf & "   [idSottoSettore],"
        sql = sql & vbCrLf & "   [TipoProgetto],"
        sql = sql & vbCrLf & "   [Obiettivi],"
        sql = sql & vbCrLf & "   [Risultati],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [idFinanziatore],"
        sql = sql & vbCrLf & "   [Type] ,"
        sql = sql & vbCrLf & "   [Number],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [TitoloBreve],"
        sql = sql & vbCrLf & "   [IdDatePresentazione],"
        sql = sql & vbCrLf & "   [IdDateContratto],"
        sql = sql & vbCrLf & "   [IdDateStart],"
        sql = sql & vbCrLf & "   [IdDateEnd],"
        sql = sql & vbCrLf & "   [ProjectLocation],"
        sql = sql & vbCrLf & "   [KindOfProject],"
        sql = sql & vbCrLf & "   [Mese1],"
        sql = sql & vbCrLf & "   [Mese2],"
        sql = sql & vbCrLf & "   [Mese3],"
        sql = sql & vbCrLf & "   [Mese4],"
        sql = sql & vbCrLf & "   [Report],"
        sql = sql & vbCrLf & "   [PrimoReport],"
        sql = sql & vbCrLf & "   [IdValutaReport],"
        sql = sql & vbCrLf & "   [idSottoSettore],"
        sql = sql & vbCrLf & "   [TipoProgetto],"
        sql = sql & vbCrLf & "   [Obiettivi],"
        sql = sql & vbCrLf & "   [Risultati],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        ' As with the other IdAutoNumber tables, the key passed to S_Da names the first copied
        ' column.
        sql = sql & vbCrLf & S_Da("Progettiproposte", "IdAutonumber")

        Accendi("Progettiproposte")
        If F_EseguiSpExportArc(sql) = False Then
            ErrArchivia = True
        End If

        ' Last table in the sequence. After this block the sub leaves through Exit Sub.
        sql = "Insert into [" & NomeArchivio & "].[dbo].[ProgettiProposte_1ObiettivoGenerale]("
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [Indicatori],"
        sql = sql & vbCrLf & "   [FontiVerifica],"
        sql = sql & vbCrLf & "   [CondizioniEsterne],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdProposta],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [Indicatori],"
        sql = sql & vbCrLf & "   [FontiVerifica],"
        sql = sql & vbCrLf & "   [CondizioniEsterne],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        sql = sql & vbCrLf & S_Da("ProgettiProposte_1ObiettivoGenerale", "IdAutonumber")

        Accendi("ProgettiProposte_1ObiettivoGenerale")
        If F_EseguiSpExportArc(sql) = False Then
            ErrArchivia = True
        End If


        ' Exit Sub stops normal flow from falling through into errore. Without it, every run would
        ' end with a message box and ErrArchivia set to True even when nothing failed.
        Exit Sub
errore:
        ' Shows the error text together with the statement that sql held when the error occurred,
        ' so the failing table can be identified. MsgBox is modal, so the export waits here until
        ' the user closes the box.
        MsgBox(Err.Description & vbCrLf & sql)
        ' Marks the run as failed in the same way as a False return from F_EseguiSpExportArc, so
        ' callers need to check only one flag for either kind of failure.
        ErrArchivia = True
        ' Resume Next continues with the statement after the one that raised the error. The blocks
        ' for the remaining tables therefore still run, and each of them overwrites sql.
        Resume Next

    End Sub


End Module
