' Serves as a launcher menu for the asset screens. Three buttons open other forms by name through
' LoadForm and then hide this one, while closing it hands control back through Back_Form. When the
' form loads, TraduciFormAvvio_Cespiti sets the captions from the client language code held in
' Id_LinguaClient. Stampa3, Stampa5, Stampa6 and Button1 each show a message box and return at
' once. The form keeps no fields of its own, and everything it reads or calls, such as LoadForm,
' Back_Form and Id_LinguaClient, comes from outside this class.
Option Strict Off
Option Explicit On
Friend Class Avvio_Cespiti
	
	Private Sub Command7_Click_1(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' Closing raises FormClosed, which in turn runs Back_Form. The navigation handlers use
		' Hide instead, which does not raise FormClosed.
		Me.Close()
	End Sub

    ''' <summary>
    ''' Load runs before the form is first shown, so the translated captions are already in place
    ''' when it appears.
    ''' </summary>
    Private Sub Avvio_Cespiti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormAvvio_Cespiti()
        On Error Resume Next

    End Sub

    ''' <summary>
    ''' Fires on every real close, whether from the title bar or from Me.Close. It does not fire
    ''' when the navigation buttons below only hide the form.
    ''' </summary>
    Private Sub Avvio_Cespiti_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub

    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
        LoadForm("CespitiConservazione", True)
        ' Hide rather than Close keeps this instance alive and skips FormClosed, so Back_Form is
        ' not called while the newly opened form is in use.
        Me.Hide()
    End Sub

    Private Sub Command36_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command36.Click

        ' Uses the same open-then-hide sequence as Command35, this time for the form that LoadForm
        ' resolves from the name CespitiTender.
        LoadForm("CespitiTender", True)
        Me.Hide()



    End Sub

    Private Sub Command10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command10.Click


        ' Uses the same open-then-hide sequence again, for the form named Ric_Cespiti. Because
        ' this form stays hidden rather than closed, it can be shown again without reloading.
        LoadForm("Ric_Cespiti", True)
        Me.Hide()

    End Sub

    Private Sub Stampa5_Click(sender As Object, e As EventArgs) Handles Stampa5.Click

        MsgBox("Work In Progress")
        Exit Sub
        sql = "SELECT     "
        sql = sql & vbCrLf & " Cespiti.IdCespite"
        sql = sql & vbCrLf & " , Cespiti.Titolo"
        sql = sql & vbCrLf & " , Cespiti.Marca"
        sql = sql & vbCrLf & " , CespitiConservazione.Descrizione"
        sql = sql & vbCrLf & " , Cespiti.Descrizione AS Expr1"
        sql = sql & vbCrLf & " , CespitiProceduraAcquisti.Descrizione AS Expr2"
        sql = sql & vbCrLf & " , Stati.DescStato"
        sql = sql & vbCrLf & " , P2.titolobreve"
        sql = sql & vbCrLf & " , Gruppicoge.BudgetItem + N' ' + Gruppicoge.Dettagli AS Asset"
        sql = sql & vbCrLf & " , Cespiti.DataInizioProcedura"
        sql = sql & vbCrLf & " , Cespiti.DataAcquisto"
        sql = sql & vbCrLf & " , Cespiti.DataInstallazione"
        sql = sql & vbCrLf & " , Contatti.NomeSocietà"
        sql = sql & vbCrLf & " , Cespiti.NumeroFattura"
        sql = sql & vbCrLf & " , Cespiti.DataTransazione AS Expr4"
        sql = sql & vbCrLf & " , Valute.Descrizione AS Expr5"
        sql = sql & vbCrLf & " , Cespiti.Importo AS Expr6"
        sql = sql & vbCrLf & " , Cespiti.Euro AS Expr7"
        sql = sql & vbCrLf & " , Cespiti.NumeroTransazione AS Expr8"
        sql = sql & vbCrLf & " , Cespiti.QuotaAmm"
        sql = sql & vbCrLf & " , Cespiti.QuotaAmmAcc"
        sql = sql & vbCrLf & " , CespitiAmmortamenti.DataFine"
        sql = sql & vbCrLf & " , CespitiAmmortamenti.Importo"
        sql = sql & vbCrLf & " , CespitiAmmortamenti.Euro"
        sql = sql & vbCrLf & " , CespitiAmmortamenti.DataTransazione"
        sql = sql & vbCrLf & " , CespitiAmmortamenti.NumeroTransazione"
        sql = sql & vbCrLf & " , GCF.BudgetItem + ' ' + GCF.Dettagli AS CFondo"
        sql = sql & vbCrLf & " , GCA.ContoReport + N' ' + GCA.NomeConto AS Expr3"
        sql = sql & vbCrLf & " FROM         Cespiti"
        sql = sql & vbCrLf & " LEFT JOIN    CespitiAmmortamenti ON Cespiti.IdCespite = CespitiAmmortamenti.IdCespite "
        sql = sql & vbCrLf & " LEFT JOIN    Conti AS GCA ON CespitiAmmortamenti.IDCQuota = GCA.IdConto "
        sql = sql & vbCrLf & " LEFT JOIN    Gruppicoge AS GCF ON CespitiAmmortamenti.IDConto = GCF.IDGruppo "
        sql = sql & vbCrLf & " LEFT JOIN    Progetti P2 ON Cespiti.IdProgetto = P2.ID "
        sql = sql & vbCrLf & " LEFT JOIN    Progetti P1 ON CespitiAmmortamenti.IdProgetto = P1.ID "
        sql = sql & vbCrLf & " LEFT JOIN    CespitiConservazione ON Cespiti.IDCondizioni = CespitiConservazione.ID "
        sql = sql & vbCrLf & " LEFT JOIN    CespitiProceduraAcquisti ON Cespiti.IdProceduraO = CespitiProceduraAcquisti.ID "
        sql = sql & vbCrLf & " LEFT JOIN    CespitiProceduraAcquisti AS CespitiProceduraAcquisti_1 ON Cespiti.IdProceduraO = CespitiProceduraAcquisti_1.ID "
        sql = sql & vbCrLf & " LEFT JOIN    Stati ON Cespiti.IdOrigine = Stati.IdStato "
        sql = sql & vbCrLf & " LEFT JOIN    Gruppicoge ON Cespiti.IDGruppo = Gruppicoge.IDGruppo "
        sql = sql & vbCrLf & " LEFT JOIN    Contatti ON Cespiti.IDContatto = Contatti.IdContatto "
        sql = sql & vbCrLf & " LEFT JOIN    Valute ON Cespiti.IdValuta = Valute.Id"
        sql = sql & vbCrLf & " LEFT JOIN   CespitiTipoBene ON Cespiti.IdTipo = CespitiTipoBene.ID"
        sql = sql & vbCrLf & "ORDER BY Cespiti.Titolo"
        SalvaInTxtComando(sql)

        On Error Resume Next

        GetExcel(NomeFolderTemp & "\Cespiti.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("Cespiti")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        ExportRsetInXls("A5", sql)

        On Error Resume Next

        SalvaXls("Registro_Cespiti")
        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
SalvaOLD:

    End Sub

    Private Sub Stampa3_Click(sender As Object, e As EventArgs) Handles Stampa3.Click
        MsgBox("Work In Progress")
        Exit Sub

        Dim Colonne As Short
        Dim ValoreCampo As String


    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        MsgBox("Work In Progress")
        Exit Sub
        Dim Colonne As Short
        Dim ValoreCampo As String

    End Sub

    Private Sub Stampa6_Click(sender As Object, e As EventArgs) Handles Stampa6.Click


        MsgBox("Work In Progress")
        Exit Sub
        Dim Colonne As Short
        Dim ValoreCampo As String


    End Sub

    ''' <summary>
    ''' Sets the visible text of nine controls: the first tab page, the three navigation buttons,
    ''' the heading label, Button1 and the three Stampa buttons. Each branch assigns all nine, so no
    ''' caption is left over from a previous language.
    ''' </summary>
    Private Sub TraduciFormAvvio_Cespiti()
        ' With errors ignored, a failing assignment is skipped and the remaining captions are
        ' still set. One example is SSTab1 having no page at index 0.
        On Error Resume Next

        ' Only the four codes EN, ES, PO and FR get their own branch. Any other value of
        ' Id_LinguaClient falls through to Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                ' Item(0) is the first tab page, the only tab whose title is translated here.
                Me.SSTab1.Tabpages.Item(0).Text = "Data Management"
                Button1.Text = "Form Asset Depreciacion"
                Command10.Text = "Asset management"
                Command35.Text = "Operational cond."
                Command36.Text = "Purchase procedures"
                Label21.Text = "Asset management"
                Stampa3.Text = "Form - Assets"
                Stampa5.Text = "Assets"
                Stampa6.Text = "Assets Journal"
            Case "ES"
                Me.SSTab1.Tabpages.Item(0).Text = "Gestión De Datos"
                Button1.Text = "Formulário Depreciação de Ativos"
                Command10.Text = "Gestión de activos"
                Command35.Text = "Conservación"
                Command36.Text = "Procedimientos de compra"
                Label21.Text = "Gestión de activos"
                Stampa3.Text = "Formulário - Ativos"
                Stampa5.Text = "Bienes"
                Stampa6.Text = "Diário de Ativos"
            Case "PO"
                Me.SSTab1.Tabpages.Item(0).Text = "Gestão de Dados"
                Button1.Text = "Formulario depreciación de activos"
                Command10.Text = "Gestão De Ativos"
                Command35.Text = "Conservação"
                Command36.Text = "Procedimentos de Compra"
                Label21.Text = "Gestão De Ativos"
                Stampa3.Text = "Formulario - Activos"
                Stampa5.Text = "Imobilizado"
                Stampa6.Text = "Diario de activos"
            Case "FR"
                Me.SSTab1.Tabpages.Item(0).Text = "Gestion des données"
                Button1.Text = "Formulaire d'amortissement des actifs"
                Command10.Text = "Asset Management"
                Command35.Text = "Conservation"
                Command36.Text = "Procédures d'achat"
                Label21.Text = "Asset Management"
                Stampa3.Text = "Formulaire - Actifs"
                Stampa5.Text = "Immobilisations"
                Stampa6.Text = "Journal des actifs"
            ' Case Else carries the Italian captions, so they act as the default for every
            ' language code not listed above.
            Case Else
                Me.SSTab1.Tabpages.Item(0).Text = "Gestione Dati"
                Button1.Text = "Schede Amm. Cespiti"
                Command10.Text = "Gestione Cespiti"
                Command35.Text = "Stato Conservazione"
                Command36.Text = "Procedure Acquisto"
                Label21.Text = "Gestione Cespiti"
                Stampa3.Text = "Schede Cespiti"
                Stampa5.Text = "Cespiti"
                Stampa6.Text = "Registro Cespiti"
        End Select
    End Sub
End Class
