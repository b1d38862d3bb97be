' Imports the data uploaded to a synchronisation database into the main database, table by table,
' and aligns the per-site send dates between the two. Command9 runs the full import in a fixed
' order: it prunes contattiRaggruppa, asks whether already-imported records may be replaced, calls
' one import routine per table, and then refreshes send dates and the per-site 'Output' markers in
' the TempDatePD table for this PC. A double-click on DataGrid1 imports the budget of a single
' project row and then moves the selection to the next row. Each routine opens and closes the
' shared cn_Synchro connection itself, so one routine must close it before the next opens it
' again.
Imports System.Data.SqlClient
Imports ADODB
Imports Scripting

Partial Class ImportaParziale
    Inherits System.Windows.Forms.Form

    Dim PosStart1 As Double
    ''' <summary>
    ''' Row index saved before a budget import; after the import it is increased by one so the
    ''' selection moves to the next row.
    ''' </summary>
    Dim PosDgv1 As Double
    ' The grid whose scroll position and current row PosStart1 and PosDgv1 hold.
    Dim PosDaGrid As DataGridView

    ''' <summary>
    ''' Runs the whole import between CmdPlay_Click and CmdStop_Click, showing each step's name in
    ''' Comunica. Tables are imported in a set order: currencies and rates first, then accounting,
    ''' payroll, assets, contacts, accounts and projects.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        If IsNt(Id_sede) = True Then Exit Sub
        If IsNt(NomeDbSynchro) = True Then Exit Sub
        If MsgBox("Importo TUTTI i dati caricati dal Loco? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        CmdPlay_Click(Me)
        ' From here any error shows its message and Resume Next continues with the statement after
        ' the one that failed, so one failed table does not stop the remaining imports.
        On Error GoTo errDett

        cn_Synchro.Open(ConnServer)

        ' Drops contattiRaggruppa rows with no source id, no target id, or source equal to target,
        ' because such rows would group a contact with nothing or with itself.
        cn.Execute(" DELETE  from  contattiRaggruppa  where idCancella=0")
        cn.Execute(" DELETE  from  contattiRaggruppa  where IdNuovo=0")
        cn.Execute(" DELETE  from  contattiRaggruppa  where idCancella=IdNuovo")

        Comunica.Text = ""

        ' Sostituisci starts False on every run. The replace question is asked only for site 1 or
        ' for a site that F_Coordinamento accepts.
        Sostituisci = False

        If Id_SedeGlobale = 1 Or F_Coordinamento(Id_SedeGlobale) Then
            If MsgBox("Vuoi sostituire le registrazioni già importate e non definitive?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then Sostituisci = True
        End If
        Comunica.Visible = True

        Comunica.Text = "Valute Obbligatoriamente per prime!!!"
        ' Currency tables are imported before everything else, because the later rate and
        ' transaction tables refer to them.
        Call Import_valute(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Valute Loco"
        Call Import_valuteLoco(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Sedi"
        Call Import_elencosedi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "AreeGeografiche"

        Comunica.Text = "AreeGeograficheSede"

        Comunica.Text = "AreeStati"

        Comunica.Text = "cambi"
        Call Import_cambi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi Diretti"
        Call Import_CambiDiretti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi Fissi"
        Call Import_CambiFissi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi InforEuro"
        Call Import_CambiInfoEuro(Nome_Db, NomeDbSynchro)

        Comunica.Text = "cambistati"
        Call Import_cambistati(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi OER"
        Call Import_CambiUic(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi UN"
        Call Import_CambiUn(Nome_Db, NomeDbSynchro)

        Comunica.Text = "cashbalance"
        Call Import_cashbalance(Nome_Db, NomeDbSynchro)

        Comunica.Text = "descrizione_buste_paga"
        Call Import_descrizione_buste_paga(Nome_Db, NomeDbSynchro)

        Comunica.Text = "dizionario"
        Call Import_dizionario(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Elencocoordinamenti"
        Call Import_Elencocoordinamenti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "finanziatore"
        Call Import_finanziatore(Nome_Db, NomeDbSynchro)

        Comunica.Text = "funzione"
        Call Import_funzione(Nome_Db, NomeDbSynchro)

        Comunica.Text = "indirizzomail"
        Call Import_indirizzomail(Nome_Db, NomeDbSynchro)

        Comunica.Text = "NoteDiDebito"
        Call Import_NoteDiDebito(Nome_Db, NomeDbSynchro)

        Comunica.Text = "banche"
        Call Import_banche(Nome_Db, NomeDbSynchro)

        Comunica.Text = "BancheSedi"
        Call Import_BancheSedi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Partitadoppia"
        Call Import_partitadoppia(Nome_Db, NomeDbSynchro)

        Comunica.Text = "partitadoppiaCollegate"
        Call Import_partitadoppiaCollegate(Nome_Db, NomeDbSynchro)

        Comunica.Text = "PartitaDoppiaRipartizioni"
        Call Import_PartitaDoppiaRipartizioni(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Transfershq"
        Call Import_Transfershq(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Acquisti"
        Call Import_bustetesta(Nome_Db, NomeDbSynchro)


        Comunica.Text = "BustePagaLocoLocalCharges"
        Call Import_BustePagaLocoLocalCharges(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Std Buste Paga "
        Call Import_BustePagaStd2024(Nome_Db, NomeDbSynchro)

        If Id_SedeGlobale <> 1 Then
        End If

        Comunica.Text = "Cespiti"

        Comunica.Text = "CespitiConservazione"
        Call Import_CespitiConservazione(Nome_Db, NomeDbSynchro)

        Comunica.Text = "CespitiProceduraAcquisti"
        Call Import_CespitiProceduraAcquisti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "CespitiTipoBene"
        Call Import_CespitiTipoBene(Nome_Db, NomeDbSynchro)

        Comunica.Text = "AreaBilOng"
        Call Import_AreaBilOng(Nome_Db, NomeDbSynchro)

        Comunica.Text = "AreaBilProgetti"
        Call Import_AreaBilProgetti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "AreeBilanci"
        Call Import_AreeBilanci(Nome_Db, NomeDbSynchro)


        Comunica.Text = "AreeProgetti"
        Call Import_AreeProgetti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "contatti"
        ' The same cleanup runs again just before the contact import, so bad grouping rows added
        ' by the earlier steps do not reach Import_ContattiRaggruppa.
        cn.Execute(" DELETE  from  contattiRaggruppa  where idCancella=0")
        cn.Execute(" DELETE  from  contattiRaggruppa  where IdNuovo=0")
        cn.Execute(" DELETE  from  contattiRaggruppa  where idCancella=IdNuovo")

        Call Import_contatti(Nome_Db, NomeDbSynchro)
        Call Import_ContattiRaggruppa(Nome_Db, NomeDbSynchro)


        Comunica.Text = "contattidaelenco"
        Call Import_contattidaelenco(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContattiSedi"
        Call Import_ContattiSedi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "comuni"
        Call Import_comuni(Nome_Db, NomeDbSynchro)

        Comunica.Text = "CondizioniPagamento"
        Call Import_CondizioniPagamento(Nome_Db, NomeDbSynchro)

        Comunica.Text = "CondizioniPagamentoDecorrenza"
        Call Import_CondizioniPagamentoDecorrenza(Nome_Db, NomeDbSynchro)

        Comunica.Text = "gruppicoge"
        Call Import_gruppicoge(Nome_Db, NomeDbSynchro)

        Comunica.Text = "tipi_di_conto"

        Comunica.Text = "Titoli Budget Lines"
        Call Import_ContiTitoli(Nome_Db, NomeDbSynchro)

        Comunica.Text = "conti"
        Call Import_conti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContiBadge"
        Call Import_ContiBadge(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContiForfait"
        Call Import_ContiForfait(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContiOneriStruttura"
        Call Import_ContiOneriStruttura(ApriDbSede.Nome_Db, NomeDbSynchro)

        Comunica.Text = "countryrapresentative"
        Call Import_countryrapresentative(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Progetti"

        ' The checkbox selects between the two project import routines.
        If CheckBox1.Checked Then
            Call Import_progettiPrevLoco(Nome_Db, NomeDbSynchro)
        Else
            Call Import_progetti(ApriDbSede.Nome_Db, NomeDbSynchro)
        End If

        Comunica.Text = "datereport"
        Dim rc As Boolean
        rc = False
        ' The same checkbox also becomes the flag passed to the report-date import.
        If CheckBox1.CheckState = CheckState.Checked Then rc = True
        Call Import_datereport(ApriDbSede.Nome_Db, NomeDbSynchro, rc)

        Comunica.Text = "info_amministrative"
        Call Import_info_amministrative(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ProgettiDipendenze"
        Call Import_ProgettiDipendenze(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ProgettiReports"
        Call Import_ProgettiReports(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ProgettiSedi"
        Call Import_ProgettiSedi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "stati"
        Call Import_stati(Nome_Db, NomeDbSynchro)

        Comunica.Text = "tipo_infoamministrative"
        Call Import_tipo_infoamministrative(Nome_Db, NomeDbSynchro)

        Comunica.Text = "tipocontributo"
        Call Import_tipocontributo(Nome_Db, NomeDbSynchro)

        ' Cleanup errors after the imports are ignored silently. cn_Synchro is closed first
        ' because AggornaDataSynchro opens it again with a different connection string.
        On Error Resume Next

        cn_Synchro.Close()

        Call AggornaDataSynchro()

        ' Rebuilds the 'Output' rows of this PC's TempDatePD table: existing 'Output' rows are
        ' removed, then one row per idSede is added from partitadoppia.
        sql = "DELETE FROM TempDatePD" & NomePc
        sql = sql & vbCrLf & " WHERE Source = 'Output'"
        cn.Execute(sql)

        sql = "INSERT INTO TempDatePD" & NomePc & " ("
        sql = sql & vbCrLf & "  Source "
        sql = sql & vbCrLf & " , idSede  "
        sql = sql & vbCrLf & " , NumeroTransazione  "
        sql = sql & vbCrLf & " , Data "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " 'Output' as Source "
        sql = sql & vbCrLf & " , idSede  "
        ' Both MAX values are taken separately within each idSede, so the highest transaction
        ' number and the latest date can come from different rows.
        sql = sql & vbCrLf & " , MAX(NumeroTransazione)  "
        sql = sql & vbCrLf & " , MAX(DataTransazione) as data "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " partitadoppia"

        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & " idSede  "
        cn.Execute(sql)

        sql = "DELETE FROM TempDatePD" & NomePc
        sql = sql & vbCrLf & " WHERE Source = 'Output'"
        ' Keeps an 'Output' row only if the same idSede also has a 'Source' row in the same table.
        ' Example: if sites 2 and 3 have Output rows but only site 2 has a Source row, the row for
        ' site 3 is deleted.
        sql = sql & vbCrLf & "AND NOT Exists (Select IdSede From TempDatePD" & NomePc & " T"
        sql = sql & vbCrLf & " WHERE Source = 'Source'"
        sql = sql & vbCrLf & " AND IdSede = TempDatePD" & NomePc & ".idsede)"
        cn.Execute(sql)

        PuliziaContatti()

        RidimensionaDT()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Comunica.Text = "Done!!!"
        Me.ProgressBar1.Visible = False

        CmdStop_Click(Me)

        Exit Sub
errDett:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Imports the budget of the double-clicked project row. The scroll position, the current row
    ''' and the grid are saved first in the form fields.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick

        If IsNt(NomeDbSynchro) = True Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub

        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        PosDaGrid = DataGrid1
        On Error Resume Next

        Dim id As Double
        Dim idBudget As Double


        id = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("ID").Value
        idBudget = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("Budget").Value

        ' A confirmation is asked only when the Budget cell holds a value. The imported key comes
        ' from the ID cell, which replaces the Budget value read above.
        If IsNt(idBudget) = False Then
            If MsgBox("Vuoi importare il budget del progetto " & DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("descrizione").Value & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Err is cleared so that the check below reports only failures from opening the
                ' connection, the budget import or closing it.
                Err.Clear()
                cn_Synchro.Open(StringaSynchro)

                With DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("id")
                    idBudget = .Value
                    Call ImportaTabBudegtInMainDb(idBudget, Nome_Db, NomeDbSynchro)
                    ' idBudget is written back into the ID cell, so any value the import routine
                    ' leaves in the variable appears in the grid.
                    .Value = idBudget
                End With
                cn_Synchro.Close()

                If Err.Number <> 0 Then
                    MsgBox(Err.Description)
                Else
                    ' The budget summary is refreshed with the ID read before the import, not with
                    ' the value written back into the cell.
                    Call AggRiepBudget(id)
                    Call Ridimensiona()
                End If
            End If
        End If

        On Error Resume Next
        ' Moves the selection one row down. On the last row the index goes out of range, and
        ' Resume Next ignores that error.
        DataGrid1.Rows(PosDgv1).Selected = False
        PosDgv1 += 1
        DataGrid1.Rows(PosDgv1).Selected = True
        On Error Resume Next
        Exit Sub
errDett:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' For each site above 1 in the synchronisation elencosedi, fills in a missing idDataInvio with
    ''' F_DataBilancio() on both sides. The local row then keeps the later of the two dates. Unlike
    ''' the main import, the first error stops the loop, closes the connection and closes the
    ''' recordsets.
    ''' </summary>
    Private Sub AggornaDataSynchro()
        On Error GoTo errDett

        cn_Synchro.Open(StringaSynchro)

        With rrcd0
            Call .Open("select * from elencosedi where idsede > 1", cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Dim s As String
            Do While Not .EOF
                s = "select * from elencosedi where idsede =" & .Fields("idsede").Value
                ' The local row is opened again for every site and closed at the end of each pass,
                ' so rrcd1 can be reused for the next site.
                rrcd1.Open(s, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If IsNt(.Fields("idDataInvio").Value) = True Then
                    .Fields("idDataInvio").Value = F_DataBilancio()
                End If

                If rrcd1.EOF = False Then
                    If IsNt(rrcd1.Fields("idDataInvio").Value) = True Then
                        rrcd1.Fields("idDataInvio").Value = F_DataBilancio()
                    End If


                    ' The local date only moves forward. Example: if the local date is one month
                    ' earlier than the synchronisation date, it takes the synchronisation value;
                    ' if it is later, it is left unchanged.
                    If CDate(rrcd1.Fields("idDataInvio").Value) < CDate(.Fields("idDataInvio").Value) Then
                        rrcd1.Fields("idDataInvio").Value = .Fields("idDataInvio").Value
                    End If


                    .Update()
                    rrcd1.Update()
                End If
                rrcd1.Close()
                ' This update also saves the filled-in default date on the synchronisation side
                ' when there is no matching local row.
                .Update()

                .MoveNext()
            Loop
            .Close()
        End With

        cn_Synchro.Close()

        Exit Sub
errDett:
        MsgBox(Err.Description)
        If cn_Synchro.State <> ObjectStateEnum.adStateClosed Then cn_Synchro.Close()
        Call Close_rrcd()
        Exit Sub
    End Sub

End Class
