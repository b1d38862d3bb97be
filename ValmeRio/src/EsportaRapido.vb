' Fills the PartitaDoppia report columns and loads contacts from a spreadsheet into a work table
' for each machine. CreaTmpContatti must run before ImportaContatti, because the import opens the
' TMP_Contatti table suffixed with NomePc and copies cells into it by field position. The shared
' connection cn, the recordset rrcd1, the sql string and the Excel objects are used by these
' routines without being declared here. Most errors show a message box and let execution continue.
Imports ADODB

Module EsportaRapido

    ''' <summary>
    ''' Runs three updates in order, and each one installs its own error handler before it runs.
    ''' </summary>
    Private Sub AggiornaValori(ByRef Datainizio As Date, ByRef DataFine As Date)
Passo0:
        On Error GoTo Uscita
        ' Recomputes EuroCont on every row, with no date or project filter.
        sql = "update PartitaDoppia set EuroCont = eurodepositi-europrelievi"
        EseguiSqlComm(sql)
Passo1:
        On Error GoTo Uscita1
Passo2:
        On Error GoTo Uscita2

        ' Only rows with definito = -1, a transaction date inside the range given by the two
        ' dates, and idValuta above 1001 get Euroreport. Other rows keep their previous value.
        sql = "update PartitaDoppia set Euroreport = eurodepositi-europrelievi "
        sql &= vbCrLf & " where definito = -1 "
        sql &= vbCrLf & " and "
        sql &= vbCrLf & " DataTransazione between "
        sql &= StringaData(Datainizio)
        sql &= vbCrLf & " and "
        sql &= StringaData(DataFine)
        sql &= vbCrLf & " and idValuta > 1001"
        ' When Id_Progetto is set, the report is limited to that project by plain concatenation.
        If IsNothing.IsNt(Id_Progetto) = False Then
            sql &= vbCrLf & " and"
            sql &= vbCrLf & " idprogettorendiconto=" & Id_Progetto
        End If
        EseguiSqlComm(sql)
Passo3:
        On Error GoTo Uscita3
        ' Rows with no deposit and no withdrawal amount get a report value of 0. This runs after
        ' the previous update, so it overrides any value that update wrote.
        sql = "update PartitaDoppia set Euroreport = 0 where importodepositi=0 and importoprelievi =0 "
        If IsNothing.IsNt(Id_Progetto) = False Then sql &= vbCrLf & " and idprogettorendiconto = " & Id_Progetto
        EseguiSqlComm(sql)
        Exit Sub
' After the message, execution continues with the statement after the failing one.
Uscita:
        MsgBox(Err.Number & " " & Err.Description)
        Err.Clear()
        Resume Next
Uscita1:
        MsgBox(Err.Number & " " & Err.Description)
        Err.Clear()
        Resume Next
Uscita2:
        MsgBox(Err.Number & " " & Err.Description)
        Err.Clear()
        Resume Next
Uscita3:
        MsgBox(Err.Number & " " & Err.Description)
        Err.Clear()
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds the work table for the machine named by NomePc from scratch, so earlier rows are
    ''' discarded.
    ''' </summary>
    Public Sub CreaTmpContatti()
        On Error Resume Next
        ' The drop fails harmlessly when the table does not exist yet, and that error is ignored.
        sql = "DROP TABLE TMP_Contatti" & NomePc
        cn.Execute(sql)
        On Error GoTo Fine
        ' The import fills fields 0–24 by position, so the first 25 columns, DescStato to Iban,
        ' must keep this order to line up with spreadsheet columns A to Y.
        sql = "CREATE TABLE TMP_Contatti" & NomePc & "("
        sql &= vbCrLf & " DescStato nvarchar(200) NULL"
        sql &= vbCrLf & ", IdNazionaleStato nvarchar(20) NULL"
        sql &= vbCrLf & ", BadgeMoveTo  nvarchar (20) NULL"
        sql &= vbCrLf & ", TipoAnagrafe  nvarchar (50) NULL"
        sql &= vbCrLf & ", Sede  nvarchar (50) NULL"
        sql &= vbCrLf & ", ChiusoA  nvarchar (20) NULL"
        sql &= vbCrLf & ", Badge  nvarchar (20) NULL"
        sql &= vbCrLf & ", NomeSocietà  nvarchar (250) NULL"
        sql &= vbCrLf & ", Indirizzo  nvarchar (255) NULL"
        sql &= vbCrLf & ", CAP  nvarchar (20) NULL"
        sql &= vbCrLf & ", Città  nvarchar (50) NULL"
        sql &= vbCrLf & ", StatoOProvincia  nvarchar (20) NULL"
        sql &= vbCrLf & ", TelefonoUfficio  nvarchar (30) NULL"
        sql &= vbCrLf & ", IndirizzoPostaElettronica  nvarchar (50) NULL"
        sql &= vbCrLf & ", Codicefiscale  nvarchar (16) NULL"
        sql &= vbCrLf & ", ID_Card  nvarchar (20) NULL"
        sql &= vbCrLf & ", Sesso  nvarchar (1) NULL"
        sql &= vbCrLf & ", Natoa  nvarchar (35) NULL"
        sql &= vbCrLf & ", ProvinciaNascita  nvarchar (2) NULL"
        sql &= vbCrLf & ", Il  datetime  NULL"
        sql &= vbCrLf & ", Banca  varchar (100) NULL"
        sql &= vbCrLf & ", Intestatario  varchar (50) NULL"
        sql &= vbCrLf & ", CCORRENTE  nvarchar (20) NULL"
        sql &= vbCrLf & ", Bic  varchar (12) NULL"
        sql &= vbCrLf & ", Iban  varchar (50) NULL"
        sql &= vbCrLf & " , ID_NSSF  varchar (50) NULL"
        sql &= vbCrLf & " , ID_WHI  varchar (50) NULL"
        sql &= vbCrLf & ", Chiuso  bit  NOT NULL Default '0'"
        sql &= vbCrLf & ", IdStato  int  NULL"
        sql &= vbCrLf & ", IdTipoAnagrafica  int  NULL"
        sql &= vbCrLf & ", IdTipoAnagraficaOld  int  NULL"
        sql &= vbCrLf & ", IdSede  int  NULL"
        sql &= vbCrLf & ", idpagamento  int  NULL"
        sql &= vbCrLf & ", IdStaff  int  NULL"
        sql &= vbCrLf & ", idDonatore  int  NULL"
        sql &= vbCrLf & ", IdStaffMoveTo  int  NULL"
        sql &= vbCrLf & ", IdDonatoreMoveTo  int  NULL"
        sql &= vbCrLf & ", BadgeOld  nvarchar (20) NULL"
        ' The identity column is numbered by the database. Chiuso defaults to 0, and the other
        ' columns after Iban stay NULL after an import.
        sql &= vbCrLf & ", IdNum int NOT NULL IDENTITY (1, 1)"
        sql &= vbCrLf & ") "
        cn.Execute(sql)
        Exit Sub
Fine:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Appends the rows of sheet "Expform" to the work table built by CreaTmpContatti.
    ''' </summary>
    Public Sub ImportaContatti(ByVal NomeF As String)
        If IsNothing.IsNt(NomeF) Then Exit Sub
        On Error GoTo Errore
        Dim numcampi, numfile, numC As Integer
        numfile = 0
        GetExcel(NomeF)
        Dim foglio As String = "Expform"
        FocusSheet(foglio)
        ' i is incremented before each read, so reading starts at row 2 and row 1 is never
        ' imported.
        i = 1
        numC = 0
        sql = "Tmp_Contatti" & NomePc
        ' The table is opened by name with a keyset cursor so that AddNew and Update can append
        ' rows.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        numcampi = 25
        Dim l1 As String = Lettera(numcampi)
        l1 = "A:" & l1
        xlSheet.Columns(l1).Select()
        Do
            i = i + 1
            MyXl.Application.Cells(i, 1).Select()
            ' A row with column B or column H empty is skipped. numC is never reset, so the tenth
            ' skipped row anywhere in the sheet ends the import, even when more data follows.
            If IsNothing.IsNt(MyXl.Application.Cells(i, 2).Value) Or IsNothing.IsNt(MyXl.Application.Cells(i, 8).Value) Then
                numC = numC + 1
                If numC = 10 Then Exit Do
            Else
                rrcd1.AddNew()
                ' Each field numfile gets the value of spreadsheet column numfile+1.
                For numfile = 0 To numcampi - 1
                    rrcd1.Fields(numfile).Value = MyXl.Application.Cells(i, numfile + 1).Value
                Next
                rrcd1.Update()
            End If
        Loop

        rrcd1.Close()
        CloseExcel()
        Exit Sub
' Any error is shown, the recordset and the workbook are closed and the import stops.
Errore:
        MsgBox(Err.Number & " " & Err.Description)
        If rrcd1.State = ObjectStateEnum.adStateOpen Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        CloseExcel()
    End Sub

End Module
