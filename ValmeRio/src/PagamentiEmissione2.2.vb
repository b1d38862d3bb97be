' A payment-issuing form whose Load handler translates the captions, shows the company name for
' the current bank account, fills the SIA and CBI codes, zeroes two counters and recomputes the
' Sepa flag on two payment tables before resizing, totalling and displaying. It then keeps one of
' two tab pages depending on VariabiliComuni.P_Sepa. On close it runs Close_rrcd and then
' Back_Form.
Partial Friend Class PagamentiEmissione2
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents IbanSwift As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents NomeB As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents CCorr As System.Windows.Forms.TextBox
    Public WithEvents TextBox1 As System.Windows.Forms.TextBox
    Public WithEvents TextBox2 As System.Windows.Forms.TextBox
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents SWIFT As System.Windows.Forms.TextBox
    Public WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents C_CBI As System.Windows.Forms.TextBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents C_SIA As System.Windows.Forms.TextBox
    Public WithEvents Label12 As System.Windows.Forms.Label
#End Region 


    Private Sub PagamentiEmissione2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            TraduciFormPagamentiEmissione2()

            ' The name is looked up in contatti by idcontatto, using C_ContoBanca as the key.
            Combo1.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_ContoBanca)

            DataGrid1.Focus()
            ' From here to the end of the handler, any runtime error is skipped, including
            ' failures of the SQL updates below, and execution continues with the next statement.
            On Error Resume Next
            C_SIA.Text = F_CodSia()
            C_CBI.Text = F_CodCbi()
        NrInizio = 0

        NrNrFine = 0
        ' A row is flagged Sepa = 1 only if both conditions hold: its IdValuta is 1001 and its
        ' IdStato matches a Stati row with Sepa = 1.
        VariabiliComuni.sql = "update FornitoriEmettiPagamenti   set Sepa = 1"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "Where IdValuta = 1001  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriEmettiPagamenti.IdStato)  "
        cn.Execute(VariabiliComuni.sql)

        ' Complement of the previous update. A row whose IdValuta is NULL is cleared as well.
        VariabiliComuni.sql = "update FornitoriEmettiPagamenti   set Sepa = 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "Where   NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriEmettiPagamenti.IdStato)  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "OR IdValuta IS NULL OR NOT IdValuta = 1001  "
        cn.Execute(VariabiliComuni.sql)

        ' The same two-condition rule is applied to PagamentiDistintaDefinitiva.
        VariabiliComuni.sql = "update PagamentiDistintaDefinitiva   set Sepa = 1"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "Where IdValuta = 1001  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=PagamentiDistintaDefinitiva.IdStato)  "
        cn.Execute(VariabiliComuni.sql)

        ' Parentheses keep both alternatives together under the WHERE. A row with a NULL IdValuta
        ' is cleared here too.
        VariabiliComuni.sql = "update PagamentiDistintaDefinitiva   set Sepa = 0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "WHERE (NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=PagamentiDistintaDefinitiva.IdStato)  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "OR IdValuta IS NULL OR NOT IdValuta = 1001 ) "
        cn.Execute(VariabiliComuni.sql)


        ' These calls run only after all four updates, so the Sepa flags in both tables are
        ' already refreshed when they start.
        Ridimensiona()
        CalcolaTotale()
        Visualizza()
        ' Only one page remains: for example, with P_Sepa True, TabPage3 is removed and TabPage2
        ' stays.
        If VariabiliComuni.P_Sepa Then
            TabControl1.TabPages.Remove(TabControl1.TabPages("TabPage3"))
        Else
            TabControl1.TabPages.Remove(TabControl1.TabPages("TabPage2"))
        End If
        ' TabPage2 is re-enabled only when IsNt returns False for TextBox1.Text.
        TabPage2.Enabled = False
        If Not IsNt(TextBox1.Text) Then
            TabPage2.Enabled = True
        End If
    End Sub
    Private Sub PagamentiEmissione2_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        ' An error in Close_rrcd is skipped, so Back_Form still runs.
        On Error Resume Next
            Close_rrcd()

            Back_Form()




    End Sub
End Class
