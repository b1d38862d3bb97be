' Copies rows from a fixed series of tables into the tables of the same name in the database named
' by NomeArchivio, using one INSERT ... SELECT statement per table. Each block rebuilds the shared
' sql string and appends the text returned by S_Da for that table. Most blocks then call Accendi
' with the table name, and every block hands the statement to F_EseguiSpExportArc. Failures never
' stop the run: a False result or a runtime error sets ErrArchivia to True and execution moves on
' to the next table. The tables are handled in the order written. ErrArchivia is only ever set
' here and never cleared, so after the sub returns it reports whether any copy failed.
Partial Module EsportaInArchivio1

#Region "Esporta Archivio"
    Public Sub EsportaArchivio4()

        ' Any runtime error jumps to Errore, which reports it and then resumes past the failing
        ' statement, so one bad table does not abort the copies that follow.
        On Error GoTo Errore

        ' Doubling each closing bracket keeps the archive name inside a single bracketed
        ' identifier, as T-SQL requires; for example, a name Arc]X becomes [Arc]]X]. Every block
        ' repeats the same escaping at its start.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[CondizioniPagamentoDecorrenza]("
        ' INSERT ... SELECT pairs columns by position, not by name, so this target list and the
        ' select list below must have the same columns in the same order and count; adding a
        ' column means editing both lists in step.
        sql = sql & vbCrLf & "   [IDDecorrenza],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [GiornoScadenza],"
        sql = sql & vbCrLf & "   [GiornoScadenza1],"
        sql = sql & vbCrLf & "   [GiornoScadenza2],"
        sql = sql & vbCrLf & "   [GiornoScadenza3],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [mese1],"
        sql = sql & vbCrLf & "   [mese2],"
        sql = sql & vbCrLf & "   [mese3]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDDecorrenza],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [GiornoScadenza],"
        sql = sql & vbCrLf & "   [GiornoScadenza1],"
        sql = sql & vbCrLf & "   [GiornoScadenza2],"
        sql = sql & vbCrLf & "   [GiornoScadenza3],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [mese1],"
        sql = sql & vbCrLf & "   [mese2],"
        sql = sql & vbCrLf & "   [mese3]"
        ' Whatever S_Da returns for this table and column name is appended directly after the last
        ' selected column, so that text must complete the statement; the vbCrLf keeps it on its
        ' own line rather than glued to the column name.
        sql = sql & vbCrLf & S_Da("CondizioniPagamentoDecorrenza", "IDDecorrenza")
        ' Accendi receives the table name after the statement is fully built and before it runs;
        ' every block that calls it uses this same position.
        Accendi("CondizioniPagamentoDecorrenza")
        ' Only the False branch does anything: a True result leaves the flag untouched, while
        ' False sets ErrArchivia and falls through to the next table instead of returning.
        If F_EseguiSpExportArc(sql) Then
        Else
            ErrArchivia = True
        End If

        ' Each block restarts sql with a plain assignment, which discards the previous statement.
        ' The blocks therefore share no SQL text, and the only state carried between them is
        ' ErrArchivia.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[openreportsbank]("
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [ID_CPartita],"
        sql = sql & vbCrLf & "   [ImportoDepositi],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [DataTransazione],"
        sql = sql & vbCrLf & "   [DescrizioneTransazione],"
        sql = sql & vbCrLf & "   [Description],"
        sql = sql & vbCrLf & "   [Ref_Nr],"
        sql = sql & vbCrLf & "   [EuroDepositi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
        sql = sql & vbCrLf & "   [Progetto],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [ID_CPartita],"
        sql = sql & vbCrLf & "   [ImportoDepositi],"
        sql = sql & vbCrLf & "   [ImportoPrelievi],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [DataTransazione],"
        sql = sql & vbCrLf & "   [DescrizioneTransazione],"
        sql = sql & vbCrLf & "   [Description],"
        sql = sql & vbCrLf & "   [Ref_Nr],"
        sql = sql & vbCrLf & "   [EuroDepositi],"
        sql = sql & vbCrLf & "   [EuroPrelievi],"
        sql = sql & vbCrLf & "   [Progetto],"
        sql = sql & vbCrLf & "   [DataReport],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("openreportsbank", "Idconto")
        If F_EseguiSpExportArc(sql) Then
        Else
            ErrArchivia = True
        End If

        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[CondizioniPagamentoTipoIncasso]("
        sql = sql & vbCrLf & "   [IdTipoRimessa],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdTipoRimessa],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale]"
        sql = sql & vbCrLf & S_Da("CondizioniPagamentoTipoIncasso", "IdTipoRimessa")
        Accendi("CondizioniPagamentoTipoIncasso")
        If F_EseguiSpExportArc(sql) Then
        Else
            ErrArchivia = True
        End If

        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[OrdineBilancio]("
        sql = sql & vbCrLf & "   [IDMacro],"
        sql = sql & vbCrLf & "   [Natura] ,"
        sql = sql & vbCrLf & "   [IDMacroContiCoge],"
        sql = sql & vbCrLf & "   [Ordine]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDMacro],"
        sql = sql & vbCrLf & "   [Natura] ,"
        sql = sql & vbCrLf & "   [IDMacroContiCoge],"
        sql = sql & vbCrLf & "   [Ordine]"
        sql = sql & vbCrLf & S_Da("OrdineBilancio", "IdMacro")
        Accendi("OrdineBilancio")
        If F_EseguiSpExportArc(sql) Then
        Else
            ErrArchivia = True
        End If

        ' ContatoreND and contatorepd begin with the same columns, but contatorepd has seven more,
        ' so each block keeps its own full column list and the two cannot be merged by copying one
        ' into the other.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ContatoreND]("
        sql = sql & vbCrLf & "   [Id],"
        sql = sql & vbCrLf & "   [Contatore],"
        sql = sql & vbCrLf & "   [IdDate],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Anno]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [Id],"
        sql = sql & vbCrLf & "   [Contatore],"
        sql = sql & vbCrLf & "   [IdDate],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Anno]"
        sql = sql & vbCrLf & S_Da("ContatoreND", "Id")
        Accendi("ContatoreND")
        If F_EseguiSpExportArc(sql) Then
        Else
            ErrArchivia = True
        End If

        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[contatorepd]("
        sql = sql & vbCrLf & "   [Id],"
        sql = sql & vbCrLf & "   [Contatore],"
        sql = sql & vbCrLf & "   [IdDate],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [IdDataInvio],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdDataRiepilogativo],"
        sql = sql & vbCrLf & "   [Liquidazione],"
        sql = sql & vbCrLf & "   [UltimaPaginaLgg],"
        sql = sql & vbCrLf & "   [UltimaDataLgg],"
        sql = sql & vbCrLf & "   [UltimoProgrLgg],"
        sql = sql & vbCrLf & "   [TotaleDare],"
        sql = sql & vbCrLf & "   [TotaleAvere]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [Id],"
        sql = sql & vbCrLf & "   [Contatore],"
        sql = sql & vbCrLf & "   [IdDate],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [IdDataInvio],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdDataRiepilogativo],"
        sql = sql & vbCrLf & "   [Liquidazione],"
        sql = sql & vbCrLf & "   [UltimaPaginaLgg],"
        sql = sql & vbCrLf & "   [UltimaDataLgg],"
        sql = sql & vbCrLf & "   [UltimoProgrLgg],"
        sql = sql & vbCrLf & "   [TotaleDare],"
        sql = sql & vbCrLf & "   [TotaleAvere]"
        sql = sql & vbCrLf & S_Da("contatorepd", "Id")
        Accendi("contatorepd")
        If F_EseguiSpExportArc(sql) Then
        Else
            ErrArchivia = True
        End If

        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[valute]("
        sql = sql & vbCrLf & "   [Id],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [Id],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        ' Here the second argument is IdAutonumber instead of Id, the first column listed, whereas
        ' most other blocks pass their first column.
        sql = sql & vbCrLf & S_Da("valute", "IdAutonumber")
        Accendi("valute")
        If F_EseguiSpExportArc(sql) Then
        Else
            ErrArchivia = True
        End If

        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[cambistati]("
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Fine],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [TassoCalcolato],"
        sql = sql & vbCrLf & "   [ComodoAutonumberSede],"
        sql = sql & vbCrLf & "   [IdSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [Inizio],"
        sql = sql & vbCrLf & "   [Fine],"
        sql = sql & vbCrLf & "   [Tasso],"
        sql = sql & vbCrLf & "   [IdProgetto],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [TassoCalcolato],"
        sql = sql & vbCrLf & "   [ComodoAutonumberSede],"
        sql = sql & vbCrLf & "   [IdSedeLocale]"
        sql = sql & vbCrLf & S_Da("cambistati", "Id")
        If F_EseguiSpExportArc(sql) Then
        Else
            ErrArchivia = True
        End If

        ' Like OrdineBilancio, this table lists no ComodoAutoNumberSede or idSedeLocale columns,
        ' so its two column lists hold just the three fields shown.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ParametriValoriStorici]("
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [ScartoMedia],"
        sql = sql & vbCrLf & "   [ScartoQMediaMese]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [ScartoMedia],"
        sql = sql & vbCrLf & "   [ScartoQMediaMese]"
        sql = sql & vbCrLf & S_Da("ParametriValoriStorici", "Id")
        Accendi("ParametriValoriStorici")
        If F_EseguiSpExportArc(sql) Then
        Else
            ErrArchivia = True
        End If


        ' Exit Sub keeps normal completion from falling through into the Errore handler below,
        ' which would otherwise show a message box and mark the export as failed.
        Exit Sub
Errore:
        ' sql is not a local variable, so at this point it still holds the statement that was
        ' being built or run when the error occurred. The message box shows that statement below
        ' the error description.
        MsgBox(Err.Description & vbCrLf & sql)
        ErrArchivia = True
        ' Resume Next continues at the statement after the one that raised the error, so the
        ' remaining tables are still attempted; the flag set just above stays True for the rest of
        ' the run.
        Resume Next

    End Sub
#End Region

End Module
