' Gives the Personale form's captions their text in the client's language. The form's label fields
' are declared here, and TraduciFormPersonale picks one of five blocks of captions by the value of
' Id_LinguaClient and writes each caption into its label. The method only sets Text, so it must
' run after the form's controls have been created. Calling it again after Id_LinguaClient changes
' rewrites the same labels in the new language. With Option Strict Off, late binding and implicit
' narrowing conversions compile, while Option Explicit On still requires every variable to be
' declared.
Option Strict Off
Option Explicit On

Partial Friend Class Personale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The lblLabels fields are the month column headers plus one total. Their numeric suffixes do
    ''' not follow calendar order, so the month each one shows comes only from the assignments in
    ''' TraduciFormPersonale. Being Public WithEvents, they can be reached from other code and have
    ''' their events handled with Handles clauses.
    ''' </summary>
    Public WithEvents lblLabels11 As System.Windows.Forms.Label
    Public WithEvents lblLabels0 As System.Windows.Forms.Label
    Public WithEvents lblLabels5 As System.Windows.Forms.Label
    Public WithEvents lblLabels12 As System.Windows.Forms.Label
    Public WithEvents lblLabels2 As System.Windows.Forms.Label
    Public WithEvents lblLabels8 As System.Windows.Forms.Label
    Public WithEvents lblLabels6 As System.Windows.Forms.Label
    Public WithEvents lblLabels1 As System.Windows.Forms.Label
    Public WithEvents lblLabels10 As System.Windows.Forms.Label
    Public WithEvents lblLabels9 As System.Windows.Forms.Label
    Public WithEvents lblLabels3 As System.Windows.Forms.Label
    Public WithEvents lblLabels7 As System.Windows.Forms.Label
    ''' <summary>
    ''' The LabelN fields are the captions beside the form's data fields (name, dates, project,
    ''' amounts and so on). Each one's meaning is known only from the text assigned to it below.
    ''' </summary>
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents lblLabels4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label

    ''' <summary>
    ''' Overwrites label captions in place and returns nothing. Every branch sets the same labels,
    ''' so whichever branch runs fully replaces the text left by an earlier call.
    ''' </summary>
    Private Sub TraduciFormPersonale()

        ' With Resume Next, an assignment that raises an error is skipped and the next one runs.
        ' One failing label therefore never stops the rest from being translated, and no error
        ' reaches the caller.
        On Error Resume Next

        ' Id_LinguaClient is compared with the two-letter codes EN, ES, PO and FR, and exactly one
        ' branch runs.
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Name"
                Label10.Text = "Start Date"
                Label11.Text = "End date"
                Label12.Text = "Year"
                Label13.Text = "Budget Item"
                Label14.Text = "Per Diem"
                Label17.Text = "Total"
                Label2.Text = "Project"
                Label22.Text = "Closed"
                Label25.Text = "Staff"
                Label3.Text = "Branch"
                Label4.Text = "Position"
                Label5.Text = "Kind"
                Label6.Text = "Monthly Amount"
                Label7.Text = "Year"
                Label8.Text = "Currency"
                ' The month mapping used in every block is lblLabels11 Jan, lblLabels0 Feb,
                ' lblLabels5 Mar, lblLabels12 Apr, lblLabels2 May, lblLabels8 Jun, lblLabels6 Jul,
                ' lblLabels1 Aug, lblLabels10 Sep, lblLabels9 Oct, lblLabels3 Nov and lblLabels7
                ' Dec. A new language block must follow the same mapping, or months will appear
                ' under the wrong columns.
                lblLabels0.Text = "Feb"
                lblLabels1.Text = "Aug"
                lblLabels10.Text = "Sep"
                lblLabels11.Text = "Jan"
                lblLabels12.Text = "Apr"
                lblLabels2.Text = "May"
                lblLabels3.Text = "Nov"
                ' lblLabels4 heads the yearly total beside the twelve months, so it takes the word
                ' for total rather than a month name.
                lblLabels4.Text = "Total"
                lblLabels5.Text = "Mar"
                lblLabels6.Text = "Jul"
                lblLabels7.Text = "Dec"
                lblLabels8.Text = "Jun"
                lblLabels9.Text = "Oct"

            Case "ES"
                Label1.Text = "Nombre"
                Label10.Text = "Data de início"
                Label11.Text = "Fecha final"
                Label12.Text = "Año"
                Label13.Text = "Itens de orçamento"
                Label14.Text = "Por Día"
                Label17.Text = "Total"
                Label2.Text = "Projeto"
                Label22.Text = "Cerrado"
                Label25.Text = "Funcionários"
                Label3.Text = " Filial"
                Label4.Text = "Posición"
                Label5.Text = "Tipo"
                Label6.Text = "Importe mensual"
                Label7.Text = "Ano"
                Label8.Text = "Moeda"
                lblLabels0.Text = "Feb"
                lblLabels1.Text = "Agosto"
                lblLabels10.Text = "Set"
                lblLabels11.Text = "Jen"
                lblLabels12.Text = "Abr"
                lblLabels2.Text = "May"
                lblLabels3.Text = "Nov"
                lblLabels4.Text = "Monto Global"
                lblLabels5.Text = "Mar"
                lblLabels6.Text = "Jul"
                lblLabels7.Text = "Dic"
                lblLabels8.Text = "Jun"
                lblLabels9.Text = "Oct"

            Case "PO"
                Label1.Text = "Nome"
                Label10.Text = "Fecha de inicio"
                Label11.Text = "Data final"
                Label12.Text = "Ano"
                Label13.Text = "Artículos presupuestarios"
                Label14.Text = "Por dia"
                Label17.Text = "Total"
                Label2.Text = "Proyecto"
                Label22.Text = "Fechado"
                Label25.Text = "Personal"
                Label3.Text = "Rama"
                Label4.Text = "Posição"
                Label5.Text = "Tipo"
                Label6.Text = "Valor Mensal"
                Label7.Text = "Año"
                Label8.Text = "Divisa"
                lblLabels0.Text = "Fev"
                lblLabels1.Text = "Agosto"
                lblLabels10.Text = "Set"
                lblLabels11.Text = "Jan"
                lblLabels12.Text = "Abr"
                lblLabels2.Text = "Mai"
                lblLabels3.Text = "Nov"
                lblLabels4.Text = "Total"
                lblLabels5.Text = "Mar"
                lblLabels6.Text = "Jul"
                lblLabels7.Text = "Dez"
                lblLabels8.Text = "Jun"
                lblLabels9.Text = "Out"

            Case "FR"
                Label1.Text = "Nom"
                Label10.Text = "Date de début"
                Label11.Text = "Date de fin"
                Label12.Text = "Année"
                Label13.Text = "Postes budgétaires"
                Label14.Text = "Par jour"
                Label17.Text = "Total"
                Label2.Text = "Projet"
                Label22.Text = "Fermé"
                Label25.Text = "Personnel"
                Label3.Text = "Oficine"
                Label4.Text = "Position"
                Label5.Text = "Gener"
                Label6.Text = "Montant mensuel"
                Label7.Text = "Année"
                Label8.Text = "Devise"
                lblLabels0.Text = "Fév"
                lblLabels1.Text = "Août"
                lblLabels10.Text = "Sep"
                lblLabels11.Text = "Jan"
                lblLabels12.Text = "Avr"
                lblLabels2.Text = "Mai"
                lblLabels3.Text = "Nov"
                lblLabels4.Text = "Total"
                lblLabels5.Text = "Mar"
                lblLabels6.Text = "Jui"
                lblLabels7.Text = "Déc"
                lblLabels8.Text = "Jui"
                lblLabels9.Text = "Oct"

            ' Any code other than the four above lands here, so the form always gets some caption
            ' text. This default block mixes Italian and English words.
            Case Else
                Label1.Text = "Name"
                Label10.Text = "Start Date"
                Label11.Text = "Data Fine"
                Label12.Text = "Anno"
                Label13.Text = "Budget Item"
                Label14.Text = "Per Diem"
                Label17.Text = "Total"
                Label2.Text = "Progetto"
                Label22.Text = "Closed"
                Label25.Text = "Staff"
                Label3.Text = "Sede"
                Label4.Text = "Posizione"
                Label5.Text = "Kind"
                Label6.Text = "Monthly Importo"
                Label7.Text = "Anno"
                Label8.Text = "Valuta"
                lblLabels0.Text = "Feb"
                lblLabels1.Text = "Ago"
                lblLabels10.Text = "Set"
                lblLabels11.Text = "Gen"
                lblLabels12.Text = "Apr"
                lblLabels2.Text = "Mag"
                lblLabels3.Text = "Nov"
                lblLabels4.Text = "Totale"
                lblLabels5.Text = "Mar"
                lblLabels6.Text = "Lug"
                lblLabels7.Text = "Dic"
                lblLabels8.Text = "Giu"
                ' After the last month label is set, the Select ends and the method returns
                ' without changing anything else on the form.
                lblLabels9.Text = "Ott"

        End Select

    End Sub
End Class
