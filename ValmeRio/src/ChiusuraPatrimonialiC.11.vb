' Sets the captions of this form's Descrizione control and twelve labels in one of five languages,
' chosen by the current value of Id_LinguaClient. The routine only writes Text properties and
' returns nothing, so calling it again after the language code changes re-captions the form in
' place. Every branch assigns the same thirteen controls, so no label keeps a caption left from an
' earlier language. It has to run after the controls exist, because on a missing control each
' assignment fails and is skipped.
Partial Friend Class ChiusuraPatrimonialiC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call overwrites the thirteen captions, whatever they held before, with the text of the
    ''' branch that matches.
    ''' </summary>
    Private Sub TraduciFormChiusuraPatrimonialiC()

        ' An error raised by any assignment is ignored and execution moves to the next line. One
        ' failing control therefore leaves the rest captioned, and no exception reaches the
        ' caller.
        On Error Resume Next

        ' Only the exact codes EN, ES, PO and FR get their own captions, and each value falls into
        ' exactly one branch.
        Select Case Id_LinguaClient
            Case "EN"
                Me.Descrizione.Text = "Closing Project"
                Me.Label1.Text = "Record Date"
                Me.Label10.Text = "Project"
                Me.Label18.Text = "Exclude NGO Quote"
                Me.Label2.Text = "Description"
                Me.Label21.Text = "Divert Balances to HQ"
                Me.Label3.Text = "NGO Balance"
                Me.Label4.Text = "Balance projects"
                Me.Label5.Text = "Deb/Creditor"
                Me.Label6.Text = "Branch"
                Me.Label7.Text = "Date"
                Me.Label8.Text = "Use P and L C/Account"
                Me.Label9.Text = "Last Rcd. Number"
            Case "ES"
                Me.Descrizione.Text = "Cierre de Proyecto"
                Me.Label1.Text = "Fecha de Registro"
                Me.Label10.Text = "Proyecto"
                Me.Label18.Text = "Excluir ONG Cita"
                Me.Label2.Text = "Descripción"
                Me.Label21.Text = "Cierre de cuentas del Balance General"
                Me.Label3.Text = "Balance ONG"
                Me.Label4.Text = "Balance Proyectos"
                Me.Label5.Text = "Deu/Acreedore"
                Me.Label6.Text = "Rama"
                Me.Label7.Text = "Fecha"
                Me.Label8.Text = "Utilice C/transitoria Económico"
                Me.Label9.Text = "Último Número de inscripción."
            Case "PO"
                Me.Descrizione.Text = "Fechando Projeto"
                Me.Label1.Text = "Data de Entrada"
                Me.Label10.Text = "Projeto"
                Me.Label18.Text = "Excluir ONGs"
                Me.Label2.Text = "Descrição"
                Me.Label21.Text = "Fechando contas de ativos ONGs"
                Me.Label3.Text = "ONGs Balanza"
                Me.Label4.Text = "Saldo projetos"
                Me.Label5.Text = "Cre/Devedores"
                Me.Label6.Text = "Filial"
                Me.Label7.Text = "Data"
                Me.Label8.Text = "Use C/transitória Economic"
                Me.Label9.Text = "Último Número Reg."
            Case "FR"
                Me.Descrizione.Text = "Clôture de Projet"
                Me.Label1.Text = "Date d'inscription"
                Me.Label10.Text = "Projet"
                Me.Label18.Text = "Exclure les ONG"
                Me.Label2.Text = "Description"
                Me.Label21.Text = "La Clôture des comptes des ONG"
                Me.Label3.Text = "Solde ONG"
                Me.Label4.Text = "Solde Projets"
                Me.Label5.Text = "Déb/Créancier"
                Me.Label6.Text = "Branche"
                Me.Label7.Text = "Date"
                Me.Label8.Text = "Utilisez C/transitoire économique"
                Me.Label9.Text = "Dernière Nombre Reg."
            ' Any other code gets the Italian captions, so an unrecognised value still leaves
            ' every control labelled.
            Case Else
                Me.Descrizione.Text = "Chiusura Progetto"
                Me.Label1.Text = "Data Registrazione"
                Me.Label10.Text = "Progetto"
                Me.Label18.Text = "Escludi ONG"
                Me.Label2.Text = "Descrizione"
                Me.Label21.Text = "Chiusura Conti Patrimoniali a ONG"
                Me.Label3.Text = "Saldo Ong"
                Me.Label4.Text = "Saldo progetti"
                Me.Label5.Text = "Contatto"
                Me.Label6.Text = "Sede"
                Me.Label7.Text = "Data"
                Me.Label8.Text = "Usa C/transitorio Economico"
                Me.Label9.Text = "Ultimo Numero Reg."
        End Select
    End Sub

End Class
