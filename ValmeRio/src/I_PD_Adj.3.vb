' Loads pay-slip detail rows into a grid and resets shared working variables before a new entry.
' BTRidimensiona queries the slip table named by Tabella_Buste, joined to accounts, projects and
' accounting groups, and binds the result to the grid. It then sets column captions, widths,
' formats and visibility by position and restores the scroll position from stored indexes.
' I_PDAzzera clears the PD_, Id_ and BP variables, seeding the administrative site and currency
' only from a global site above 1. Both routines work through shared variables such as sql, cs and
' BTCommand rather than parameters.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient

Partial Module I_PD_Adj

    ''' <summary>
    ''' The grid is passed as Object, so every member call is late-bound; anything lacking these
    ''' members fails at run time and goes to the handler.
    ''' </summary>
    Public Sub BTRidimensiona(ByVal BPDataGrid1 As Object)
        On Error GoTo Errore_Form_Load

        sql = "SELECT T.IdBustaPaga, "
        sql = sql & vbCrLf & " T.idprogetto, "
        sql = sql & vbCrLf & " P.titolobreve, "
        sql = sql & vbCrLf & " T.idconto, "
        sql = sql & vbCrLf & " C.nomeconto,"
        sql = sql & vbCrLf & " T.PercentualeProgetto,"
        sql = sql & vbCrLf & " T.Eurodepositi, "
        sql = sql & vbCrLf & " T.description, "
        sql = sql & vbCrLf & " T.Ref_Nr, "
        sql = sql & vbCrLf & " T.IDConto1,"
        sql = sql & vbCrLf & " G.IDGruppo, "
        sql = sql & vbCrLf & " G.BudgetItem, "
        sql = sql & vbCrLf & " G.Dettagli,T.NrRes,"
        sql = sql & vbCrLf & " T.idautonumber,T.idprogettoadmin "

        ' Left joins keep every slip row even when the account, project or group is missing, and
        ' leave those fields null.
        sql = sql & vbCrLf & " FROM " & Tabella_Buste & " AS T "
        sql = sql & vbCrLf & " left join Conti AS C on  T.IDConto = C.IdConto"
        sql = sql & vbCrLf & " left join Progetti AS P on T.IdProgetto = P.ID "

        sql = sql & vbCrLf & " left join gruppicoge as G  "
        sql = sql & vbCrLf & " on C.idGruppoCoge= g.idgruppo "

        Apri_Cs()
        Dim dt As New DataTable
        BTCommand = cs.CreateCommand
        BTCommand.CommandText = sql
        PD_StrDetBusta = BTCommand.CommandText
        dt.Clear()
        ' The reader is fully consumed into dt here; the connection opened by Apri_Cs stays open
        ' until after binding.
        dt.Load(BTCommand.ExecuteReader)
        BTCommand.Dispose()


        BPDataGrid1.InitializeLifetimeService()
        ' Passing Nothing as DataMember binds the table itself.
        Dim bs As New BindingSource(dt, Nothing)

        BPDataGrid1.ReadOnly = False
        BPDataGrid1.DataSource = bs
        If BPDataGrid1.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In BPDataGrid1.Columns

                ' Each column's original header cell is wrapped in an auto-filter header cell,
                ' replacing it on that column.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)

            Next

        End If

        BPDataGrid1.RowTemplate.Height = 19

        cs.Close()
        BPDataGrid1.ReadOnly = True

        ' From here errors are skipped silently, so a column index beyond those returned is simply
        ' ignored. Indexes follow the SELECT order, for example 2 is titolobreve, 6 Eurodepositi
        ' and 13 NrRes.
        On Error Resume Next
        BPDataGrid1.Columns(0).Visible = False
        BPDataGrid1.Columns(1).Visible = False
        BPDataGrid1.Columns(2).HeaderText = "Progetto"
        BPDataGrid1.Columns(2).Width = 150
        BPDataGrid1.Columns(3).Visible = False
        BPDataGrid1.Columns(4).HeaderText = "Budget item"
        BPDataGrid1.Columns(4).Width = 250
        BPDataGrid1.Columns(5).HeaderText = "% Progetto"
        BPDataGrid1.Columns(5).Visible = False
        BPDataGrid1.Columns(5).DefaultCellStyle.Format = "#,##0.00"
        BPDataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"
        BPDataGrid1.Columns(6).HeaderText = "     €"
        BPDataGrid1.Columns(6).Width = 90
        BPDataGrid1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        BPDataGrid1.Columns(7).HeaderText = "Descrizione"
        BPDataGrid1.Columns(7).Width = 250
        BPDataGrid1.Columns(8).Visible = True
        BPDataGrid1.Columns(8).Width = 200
        BPDataGrid1.Columns(9).Visible = False 'id conto1
        BPDataGrid1.Columns(10).Visible = False ' ID gruppo coge (da togliere)
        BPDataGrid1.Columns(11).Width = 90
        BPDataGrid1.Columns(11).HeaderText = "Piano Conti"
        BPDataGrid1.Columns(12).HeaderText = "Descrizione Conto"
        BPDataGrid1.Columns(12).Width = 220
        BPDataGrid1.Columns(12).Visible = True
        BPDataGrid1.Columns(13).Visible = True
        BPDataGrid1.Columns(11).Visible = True
        ' With the 16 selected fields, Count - 2 and Count - 1 are 14 and 15, which are
        ' idautonumber and idprogettoadmin.
        BPDataGrid1.Columns(BPDataGrid1.Columns.Count - 2).Visible = False
        BPDataGrid1.Columns(BPDataGrid1.Columns.Count - 1).Visible = False
        '14 è il gruppocoge (da togliere)
        'con i prossimi tre comandi seleziono la prima riga e a seguire l'ultima fissandola
        ' quando scorre col mouse riperde il fuoco e scorre la riga perciò selezionata
        BPDataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"
        On Error Resume Next
        ' On an empty grid Rows(0) raises an error, which the preceding line skips.
        BPDataGrid1.Rows(0).Selected = False ''quando ho aperto la maschera della riga non sono ancora più posizionato su un rigo
        'come invece quando torno da una maschera con le istruzioni quà sotto
        If Not IsNt(BTPosDgv1) Then


            BPDataGrid1.FirstDisplayedScrollingRowIndex = BTPosStart1 ''seleziono il primo del datagrid in alto
            BPDataGrid1.Rows(BPDataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            BPDataGrid1.Rows(0).Selected = False
            BPDataGrid1.Rows(BTPosDgv1).Selected = False

        End If

        ' Keeps the normal path from falling into the handler.
        Exit Sub
Errore_Form_Load:
        MsgBox(Err.Description)
        Resume Next


    End Sub
    ''' <summary>
    ''' Resets the shared selection and working variables to 0, an empty string or False.
    ''' </summary>
    Public Sub I_PDAzzera()
        PD_ContoD = 0
        PD_ContoAppoggio = 0
        PD_BadgeC = ""
        PD_BadgeD = ""
        PD_SedeAmmDiv = 0
        PD_ProgRDiv = 0
        PD_SedeComDiv = 0
        PD_ContoCp = 0
        PD_ContattoC = 0
        PD_ContattoD = 0
        Id_Busta = 0
        Id_Contatto = 0
        Id_conto = 0
        Id_Fornitore = 0
        Id_Progetto = 0
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_Transferhq = 0
        Id_Valuta = 0
        N_transizione = 0
        Sede_Passaggio = 0
        PD_Contatto = 0
        PD_ContoBanca = 0
        PD_ContoCp = 0
        PD_ContoSpese = 0
        PD_IPDC_Irpef1 = 0
        PD_IPDC_Irpef2 = 0
        PD_IPDC_Irpef3 = 0
        PD_IPDC_Irpef4 = 0
        PD_IPDC_Irpef5 = 0
        PD_IPDC_Irpef6 = 0
        PD_IPDC_Irpef7 = 0
        N_Badge = ""
        PD_BadgeC = ""
        PD_BadgeD = ""
        PD_ProgR = 0
        PD_SedeCom = 0
        PD_SedeAmm = 0 'setto la sede amministrativa per la ricerca
        ' A global site of 0 or 1 leaves PD_SedeAmm at 0; with 3 it becomes 3.
        If Id_SedeGlobale > 1 Then PD_SedeAmm = Id_SedeGlobale

        PD_Val = 0
        ' The currency is looked up from the same site under the same condition, otherwise PD_Val
        ' stays 0.
        If Id_SedeGlobale > 1 Then PD_Val = F_IdValutaSede(Id_SedeGlobale)
        TRPC_ContoTransfers = 0
        BP_idBustaDett = 0
        BPErrore_Dati = False
        BPLErrore_Dati = False
        BPMemorizzaId = 0
        BPLC_busta_dettaglio = 0

        ' Finishes by running the three dependent reset routines in this order.
        RAAzzera()
        BPLAzzera()
        BP24Azzera()


    End Sub
End Module
