' Sets the captions of the form's two command buttons, description field and fourteen labels from
' the client language code, with English, Spanish, Portuguese and French branches and Italian
' texts for every other code.
Partial Friend Class ChiusuraPatrimoniali
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Reads Id_LinguaClient at call time and assigns the same sixteen controls in every branch. A
  ''' control added to one branch needs a caption in all five; otherwise it keeps whatever text it
  ''' had before, including text from an earlier language switch.
  ''' </summary>
  Private Sub TraduciFormChiusuraPatrimoniali()
    ' Any assignment that raises an error is skipped silently and the remaining captions are still
    ' set. A missing or failing control therefore never stops the translation, but it also gives
    ' no sign.
    On Error Resume Next
    ' Matching is on exact code strings. For example, a value such as "DE", or any code not listed
    ' here, falls through to Case Else and shows the Italian texts.
    Select Case Id_LinguaClient

      Case "EN"
        Command10.Text = "Closure Temp account"
        Command9.Text = "Extinguish to NGO"
        Descrizione.Text = "Closing Project"
        Label1.Text = "Rec. Date"
        Label10.Text = "Project"
        Label12.Text = "Amount"
        Label18.Text = "Exclude NGO Quote"
        Label2.Text = "Description"
        Label21.Text = "Divert Balances to HQ"
        Label3.Text = "NGO Balance"
        Label4.Text = "Balance projects"
        Label5.Text = "Account (F7-F8-F9-F10)"
        Label6.Text = "Use P and L C/Account"
        Label7.Text = "Date"
        Label8.Text = "Branch"
        Label9.Text = "Last Rcd. Number"

      Case "ES"
        Command10.Text = "Cuenta Cierre Temporal"
        Command9.Text = "Extinguir a ONG"
        Descrizione.Text = "Fechando Projeto"
        Label1.Text = "Fecha Rec."
        Label10.Text = "Proyecto"
        Label12.Text = "Importe"
        Label18.Text = "Excluir ONG Cita"
        Label2.Text = "Descripción"
        Label21.Text = "Cierre de cuentas del Balance General"
        Label3.Text = "Balance ONG"
        Label4.Text = "Balance Proyectos"
        Label5.Text = "Cuenta(F7-F8-F9-F10)"
        Label6.Text = "Utilice C/transitoria Económico"
        Label7.Text = "Fecha"
        Label8.Text = "Rama"
        Label9.Text = "Último Número de inscripción."

      ' "PO" is the code checked for the Portuguese captions.
      Case "PO"
        Command10.Text = "Encerramento C.Appoggio"
        Command9.Text = "Giroconta para ONG"
        Descrizione.Text = "Cierre de Proyecto"
        Label1.Text = "Data Rec."
        Label10.Text = "Projeto"
        Label12.Text = "Valor"
        Label18.Text = "Excluir ONGs"
        Label2.Text = "Descrição"
        Label21.Text = "Fechando contas de ativos ONGs"
        Label3.Text = "ONGs Balanza"
        Label4.Text = "Saldo projetos"
        Label5.Text = "Conta (F7-F8-F9-F10)"
        Label6.Text = "Use C/transitória Economic"
        Label7.Text = "Data"
        Label8.Text = "Filial"
        Label9.Text = "Último Número Reg."

      Case "FR"
        Command10.Text = "Clôture C.Appoggio"
        Command9.Text = "Giroconta à ONG"
        Descrizione.Text = "Clôture de Projet"
        Label1.Text = "Date de Rec."
        Label10.Text = "Projet"
        Label12.Text = "Montant"
        Label18.Text = "Exclure les ONG"
        Label2.Text = "Description"
        Label21.Text = "La Clôture des comptes des ONG"
        Label3.Text = "Solde ONG"
        Label4.Text = "Solde Projets"
        Label5.Text = "Compte ( F7-F8-F9-F10)"
        Label6.Text = "Utilisez C/transitoire économique"
        Label7.Text = "Date"
        Label8.Text = "Branche"
        Label9.Text = "Dernière Nombre Reg."

      ' Italian is both the texts for an Italian client and the fallback for every unmatched code,
      ' so this branch must stay complete.
      Case Else
        Command10.Text = "Chiusura a C.Appoggio"
        Command9.Text = "Estingui ad Ong"
        Descrizione.Text = "Chiusura Progetto"
        Label1.Text = "Data Reg."
        Label10.Text = "Progetto"
        Label12.Text = "Importo"
        Label18.Text = "Escludi ONG"
        Label2.Text = "Descrizione"
        Label21.Text = "Chiusura Conti Patrimoniali a ONG"
        Label3.Text = "Saldo Ong"
        Label4.Text = "Saldo progetti"
        Label5.Text = "Conto F7-F8-F9-F10 per filtrare"
        Label6.Text = "Usa C/transitorio Economico"
        Label7.Text = "Data"
        Label8.Text = "Sede"
        Label9.Text = "Ultimo Numero Reg."

    End Select
  End Sub

End Class
