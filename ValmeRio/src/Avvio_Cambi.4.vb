' On load, the form shows the open company's name and purges exchange-rate rows with missing
' currency codes or bad periods from three tables. Its button opens the Cambi form when insertion
' is allowed.
Imports ADODB
Partial Class Avvio_Cambi
    Inherits System.Windows.Forms.Form

    Private Sub Avvio_Cambi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormAvvio_Cambi()
        Sede_contabilita_aperta()
        AggiornaDateTime()
        ' Rows whose Inizio and Fine fall in different months are removed; only the month number
        ' is compared, not the year.
        sql = "delete from  CambiInfoEuro WHERE IsoValuta Is NULL Or Not (Month( Inizio) = Month(Fine))"
        cn.Execute(sql)
        sql = "delete from  CambiInfoEuro WHERE Year(Inizio) >" & Year(Today)
        cn.Execute(sql)
        sql = "delete from  CambiUIC WHERE IsoValuta Is NULL Or Not (Month( Inizio)= Month(Fine))"
        cn.Execute(sql)
        ' An empty IsoValuta fails the > '' test, so rows with blank codes are deleted here.
        sql = "delete from  CambiInfoEuro WHERE  Not IsoValuta > ''"
        cn.Execute(sql)
        sql = "delete from  CambiUIC WHERE NOT IsoValuta > ''"
        cn.Execute(sql)

        sql = "delete from  CambiUN WHERE IsoValuta IS NULL OR NOT IsoValuta > ''"
        cn.Execute(sql)

        DataFat = True
        UsaSedeI = False

    End Sub
    Private Sub Sede_contabilita_aperta()

        Text1.Text = Nome_Azienda


    End Sub
    Private Sub Avvio_Cambi_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub
    Private Sub ACommand1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ACommand1.Click
        ' Without insert permission the user only gets a message and this form stays open.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Return
        End If
        Cursor = Windows.Forms.Cursors.AppStarting


        LoadForm("Cambi", True)
        Me.Hide()
        Cursor = Windows.Forms.Cursors.Default

    End Sub
End Class
