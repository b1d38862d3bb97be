' Sets the visible captions of this form's buttons and labels to match the interface language code
' in Id_LinguaClient. A single Select Case picks English, Spanish, Portuguese or French text, and
' any other code falls back to Italian. Every branch assigns the same twelve controls, so a later
' call in another language replaces all captions from an earlier one.
Partial Friend Class ChiusuraTrasfFondi
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Only changes Text properties and reads nothing back, so calling it again with the same
    ''' language code gives the same captions.
    ''' </summary>
    Private Sub TraduciFormChiusuraTrasfFondi()

        ' If any assignment below fails, execution moves on to the next line, so one bad control
        ' does not stop the remaining captions from being set.
        On Error Resume Next

        'Select Case
        Select Case Id_LinguaClient
            ' The code is compared to the four listed values; anything else, including an empty
            ' string, is handled by Case Else.
            Case "EN"
                'Parte Superiore
                Command7C_Trasf.Text = "Closing Funds Transf."
                DescrizioneC_Trasf.Text = "Closing Project"

                Label1.Text = "Record Date"
                Label10.Text = "Project"
                Label2.Text = "Description"
                Label21.Text = "Close Funds Transfered"
                Label3.Text = "Received"
                Label4.Text = "Sent"

                'inferiori
                Label5.Text = "Branch"
                Label6.Text = "Balance"
                Label7.Text = "Date"
                Label9.Text = "Last Rcd. Number"

            Case "ES"
                'Parte Superiore
                Command7C_Trasf.Text = "Cierre Transferencia"
                DescrizioneC_Trasf.Text = "Fechando Projeto"

                Label1.Text = "Fecha de Registro"
                Label10.Text = "Proyecto"
                Label2.Text = "Descripción"
                Label21.Text = "Cerrar fondos transferidos"
                Label3.Text = "Recibo"
                Label4.Text = "Enviado"

                'inferiori
                Label5.Text = "Rama"
                Label6.Text = "Saldos"
                Label7.Text = "Fecha"
                Label9.Text = "Último Número de inscripción. Inserted"

            Case "PO"
                'Upper part
                Command7C_Trasf.Text = "Fechando Transferências"
                DescrizioneC_Trasf.Text = "Cierre de Proyecto"

                Label1.Text = "Data de Entrada"
                Label10.Text = "Projeto"
                Label2.Text = "Descrição"
                Label21.Text = "Clôture des fonds transférés"
                Label3.Text = "Recibo"
                Label4.Text = "Enviei"

                'lower side
                Label5.Text = "Filial"
                Label6.Text = "Saldos"
                Label7.Text = "Data"
                Label9.Text = "Último Número Reg. Inserida"

            Case "FR"
                'Upper part
                Command7C_Trasf.Text = "Fermeture des fonds"
                DescrizioneC_Trasf.Text = "Clôture de Projet"

                Label1.Text = "Date d'inscription"
                Label10.Text = "Projet"
                Label2.Text = "Description"
                Label21.Text = "Fermer les fonds transférés"
                Label3.Text = "Reçu"
                Label4.Text = "Expédié"

                'lower side
                Label5.Text = "Branche"
                Label6.Text = "Soldes"
                Label7.Text = "Date"
                Label9.Text = "Dernière Nombre Reg. Inséré"
            ' The Italian captions are the default and are used for every language code not listed
            ' above.
            Case Else
                'Upper part
                Command7C_Trasf.Text = "Chiusura Fondi Valuta"
                DescrizioneC_Trasf.Text = "Chiusura Progetto"

                Label1.Text = "Data Registrazione"
                Label10.Text = "Progetto"
                Label2.Text = "Descrizione"
                ' ChrW(160) is a non-breaking space (U+00A0) placed after the ordinary space. It
                ' does not occur in the other branches' captions.
                Label21.Text = "Chiusura Invio " & ChrW(160) & "Fondi"
                Label3.Text = "Ricevuto"
                Label4.Text = "Inviato"

                'lower side
                Label5.Text = "Sede"
                Label6.Text = "Saldo"
                Label7.Text = "Data"
                Label9.Text = "Ultimo Numero Reg. inserito"
        End Select

    End Sub
End Class
