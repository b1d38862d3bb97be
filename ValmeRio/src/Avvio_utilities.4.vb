' Utility launcher form: most buttons open another form by name through TreatForms.LoadForm and
' then hide this one, while closing it clears the shared project, site and competence ids and
' calls Back_Form. Loading the form also tidies company names in the Contatti table over the
' shared connection cn. One button refreshes Italian descriptions in several chart-of-accounts
' tables from Dizionario and then calls CaricaContiItaliano. A separate routine writes the sync
' history to the "Invii" sheet of a temporary workbook. All queries go through the shared sql
' string.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic
Partial Friend Class Avvio_utilities
    Inherits System.Windows.Forms.Form

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' Hide rather than Close keeps this form alive, so FormClosed does not run and the shared
        ' ids are not cleared.
        TreatForms.LoadForm("PreparaFilesExecSede", True)
        Me.Hide()
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        TreatForms.LoadForm("ImportaDaFileXlsPD", True)
        Me.Hide()
    End Sub

    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        TreatForms.LoadForm("Controlla_date", True)
        Me.Hide()
    End Sub

    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click

        ' Closing raises FormClosed, which resets the shared ids and calls Back_Form.
        Me.Close()
    End Sub

    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        TreatForms.LoadForm("PreparaFilesExcel", True)
        Me.Hide()
    End Sub

    Private Sub Avvio_utilities_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Ripeti acts as a one-shot flag: the next activation clears the project and site
        ' selection, then drops the flag so later activations keep it.
        If Ripeti = True Then
            Id_Progetto = 0
            Id_sede = 0
            F_sede = 0
            Ripeti = False
        End If
    End Sub
    Private Sub Avvio_utilities_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' With Resume Next, a failing control assignment or UPDATE is skipped and loading carries
        ' on.
        On Error Resume Next

        Text1.Text = Nome_Azienda
        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormAvvio_utilities()
        Ridimensiona()
        ' Order matters: a space followed by a non-breaking space (ChrW 160) becomes one space,
        ' then double spaces are halved, then the ends are trimmed.
        sql = "Update contatti set Nomesocietà = Replace (NomeSocietà,' " & ChrW(160) & "', ' ') "
        cn.Execute(sql)
        ' Replace works in a single pass, so four spaces become two, not one.
        sql = "UPDATE Contatti set NomeSocietà =Replace(NomeSocietà, '  ',' ') "
        cn.Execute(sql)
        sql = "UPDATE Contatti set NomeSocietà = Trim(NomeSocietà) "
        cn.Execute(sql)
    End Sub
    Private Sub Avvio_utilities_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs on every close, whichever button caused it.
        Id_sede = 0
        Id_Progetto = 0
        C_SedeCompetenza = 0
        Back_Form()
    End Sub
    ''' <summary>
    ''' Exports sync events with the city names of their origin and target sites to Excel.
    ''' </summary>
    Private Sub EsportaStoriaSynchro()
        sql = "SELECT "
        sql = sql & vbCrLf & " StoriaSynchro.ID, "
        sql = sql & vbCrLf & " StoriaSynchro.Descrizione, "
        sql = sql & vbCrLf & " StoriaSynchro.Data, "
        sql = sql & vbCrLf & " StoriaSynchro.DataFine AS DataRif, "
        sql = sql & vbCrLf & " elencosedi.Città AS SedeDetinazione, "
        sql = sql & vbCrLf & " elencosedi_1.Città AS SedeCompetenza"
        sql = sql & vbCrLf & " FROM         StoriaSynchro "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " elencosedi ON StoriaSynchro.IdOrigine = elencosedi.IdSede "
        ' elencosedi is joined twice under an alias, once for IdOrigine and once for IdSede, so
        ' each row carries both city names.
        sql = sql & vbCrLf & " INNER JOIN elencosedi AS elencosedi_1 ON StoriaSynchro.IdSede = elencosedi_1.IdSede"
        ' In January the filter is year > current year - 2, so it takes the current and the
        ' previous year; in any other month it takes only the current year.
        If Month(Today) < 2 Then
            sql = sql & vbCrLf & " where year(StoriaSynchro.data) > " & (Year(Today) - 2)
        Else
            sql = sql & vbCrLf & " where year(StoriaSynchro.data) = " & Year(Today)
        End If
        sql = sql & vbCrLf & " Order by "
        sql = sql & vbCrLf & " StoriaSynchro.ID, "
        sql = sql & vbCrLf & " StoriaSynchro.Descrizione, "
        sql = sql & vbCrLf & " StoriaSynchro.Data, "
        sql = sql & vbCrLf & " StoriaSynchro.DataFine, "
        sql = sql & vbCrLf & " elencosedi.Città "
        ' rrcd0 is opened on the shared connection and closed at the end of the loop.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        GetExcel(NomeFolderTemp & "\estrazione.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("Invii")


        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        ' The font is set twice on the whole sheet; only the second block also sets the size to 8.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' With no matching rows the sheet is left formatted but empty.
        If rrcd0.EOF Then
            Exit Sub
        End If
        rrcd0.MoveFirst()
        Dim j, i As Integer
        j = 1
        ' The loop starts at field 1, so ID is not written, and field i goes to column i. Row 1
        ' holds the headers (Descrizione in column 1, Data in column 2, and so on), so column
        ' count = Fields.Count - 1.
        For i = 1 To rrcd0.Fields.Count - 1
            With MyXl.Application
                .Cells(j, 1).Select()
                .Cells(j, i).Value = rrcd0.Fields(i).Name
            End With
        Next
        j = j + 1
        ' One sheet row per record, starting on row 2 under the headers.
        While rrcd0.EOF = False
            With MyXl.Application
                .Cells(j, 1).Select()
                For i = 1 To rrcd0.Fields.Count - 1
                    .Cells(j, i).Value = rrcd0.Fields(i).Value
                Next i
            End With
            j = j + 1
            rrcd0.MoveNext()
        End While
        rrcd0.Close()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TreatForms.LoadForm("Backup_datiSql", True)
        Me.Hide()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        TreatForms.LoadForm("TraduciPconti", True)
        Me.Hide()
    End Sub
    Private Sub Command35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command35.Click

        TreatForms.LoadForm("TraduciTipiConto", True)
        Me.Hide()
    End Sub
    Private Sub Command38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command38.Click
        TreatForms.LoadForm("TraduciTabelle", True)
        Me.Hide()
    End Sub
    Private Sub Command37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command37.Click
        TreatForms.LoadForm("Dialog", True)
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Asks for confirmation before overwriting descriptions with the Italian text from Dizionario.
    ''' </summary>
    Private Sub Command34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command34.Click


        ' The five language strings are assigned before S_Ask is called.
        ITA = "Vuoi caricare le tabelle originarie nella colonna in italiano?"
        ENG = "Do you want import basic columns in Italian language?"
        ESP = "¿Desea importar columnas básicas en lengua italiana?"
        POR = "Você quer importar colunas básicas em língua italiana?"

        FRA = "Voulez-vous importer colonnes de base en langue italienne?"

        If MsgBox(S_Ask(), MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        ' The progress bar is shown only for the duration of the reload.
        ProgressBar1.Visible = True
        RiCaricaItaliano()
        ' The shared recordsets are closed between the two reload steps.
        Close_rrcd()
        Call CaricaContiItaliano()


        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Each UPDATE copies Max(Italiano) from Dizionario, cut to 50 characters, into one description
    ''' column. Rows are matched on Nometabella plus a key. The WHERE NOT ... IS NULL clause leaves
    ''' rows with no dictionary entry unchanged, and Max picks one value when a key has several
    ''' entries.
    ''' </summary>
    Private Sub RiCaricaItaliano()
        Dim L, L1 As Long

        L = Mastro_lungo()
        ' L1 is the length of the sub-account prefix: for L = 2 and Conto_lungo() = 3 it is 2 + 3
        ' + 1 = 6, so the first 6 characters of BudgetItem are matched.
        L1 = L + Conto_lungo() + 1

        ' On error the message is shown, the failing sql is saved by SalvaInTxtComando, and Resume
        ' Next moves on to the following statement, so one bad UPDATE does not stop the rest.
        On Error GoTo errIns
        Passi = 0
        sql = " UPDATE GruppiCoge SET dettagli = (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'GruppiCoge' and BudgetItem = GruppiCoge.budgetItem)"
        sql = sql & vbCrLf & "  WHERE NOT (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'GruppiCoge' and BudgetItem = GruppiCoge.budgetItem) IS NULL"
        cn.Execute(sql)


        ' Group names are matched on the first L characters of BudgetItem against the
        ' 'GruppiCogeMastro' entries.
        sql = " UPDATE GruppiCoge SET Gruppi = (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'GruppiCogeMastro' and budgetItem = Left(Gruppicoge.BudgetItem," & L & ") )"
        sql = sql & vbCrLf & "  WHERE NOT (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'GruppiCogeMastro' and budgetItem = Left(Gruppicoge.BudgetItem," & L & ") ) IS NULL"
        cn.Execute(sql)

        sql = " UPDATE GruppiCoge SET Sottogruppi = (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'GruppiCogeSConto' and budgetItem =  Left(Gruppicoge.BudgetItem," & L1 & "))"
        sql = sql & vbCrLf & "  WHERE NOT (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'GruppiCogeSConto' and budgetItem = Left(Gruppicoge.BudgetItem," & L1 & ") ) IS NULL"
        cn.Execute(sql)

        ' *************************************************************************
        '                                  CONTI
        ' *************************************************************************

        sql = " UPDATE conti SET NomeConto = (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'Conti' and BudgetItem = Conti.ContoReport)"
        sql = sql & vbCrLf & "  WHERE NOT (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'Conti' and BudgetItem = Conti.ContoReport) IS NULL"
        cn.Execute(sql)

        sql = " UPDATE contiTitoli SET Titolo = (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'ContiTitoli' and BudgetItem = ContiTitoli.budgetItem)"
        sql = sql & vbCrLf & "  WHERE NOT (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'ContiTitoli' and BudgetItem = ContiTitoli.budgetItem) IS NULL"
        cn.Execute(sql)

        ' Unlike the other updates, this one does not cut the text to 50 characters and matches on
        ' Id rather than BudgetItem.
        sql = " UPDATE GruppiCogeRiclCee SET  Conto= (Select Max(Italiano) from Dizionario where Nometabella = 'BilCee' and Id = GruppiCogeRiclCee.IdAutonumber)"
        sql = sql & vbCrLf & "  WHERE NOT (Select Max(Italiano) from Dizionario where Nometabella = 'BilCee' and Id = GruppiCogeRiclCee.IdAutonumber) IS NULL"
        cn.Execute(sql)

        sql = " UPDATE macroconticoge SET  Natura= (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'macroconticoge' and BudgetItem = macroconticoge.IdMacro)"
        sql = sql & vbCrLf & "  WHERE NOT (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'macroconticoge' and BudgetItem = macroconticoge.IdMacro) IS NULL"


        cn.Execute(sql)
        ' Matched on the dictionary Id, not on BudgetItem.
        sql = " UPDATE AreeBilanci SET  Descrizione= (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'AreeBilanci' and ID = AreeBilanci.IdAreaBil)"
        sql = sql & vbCrLf & "  WHERE NOT (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'AreeBilanci' and ID = AreeBilanci.IdAreaBil) IS NULL"
        cn.Execute(sql)

        sql = " UPDATE OrdineBilancio SET  Natura= (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'OrdineBilancio' and ID = OrdineBilancio.idMacro)"
        sql = sql & vbCrLf & "  WHERE NOT (Select Left(Max(Italiano),50) from Dizionario where Nometabella = 'OrdineBilancio' and ID = OrdineBilancio.idMacro) IS NULL"
        cn.Execute(sql)

        ' Stops the normal path before reaching the error handler.
        Exit Sub
errIns:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub


End Class
