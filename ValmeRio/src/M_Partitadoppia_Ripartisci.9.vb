' Turns the movement held in rrcd0 into two linked rows appended to rrcd4. The first row goes to
' the transit account C_contoTransitorio and the second to the movement's own account, with the
' amount on opposite sides. Which side the amount takes depends on whether AvereOrigine or
' DareOrigine holds text. For currency 1001 the amount goes straight into the euro columns.
' Otherwise it goes into the currency columns, and the euro values come from F_CambioInforEuro at
' the report date. Both rows share the transaction number iii and the reference from Nrmov.
Imports BeforeAndAfter
Imports ADODB
Partial Friend Class M_Partitadoppia_Ripartisci
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Needs rrcd0 positioned on the source movement and rrcd4 open for adding. Each row is saved
    ''' by its own Update call, so an error raised while filling the second row leaves the first
    ''' already updated.
    ''' </summary>
    Private Sub MemorizzaSede()
		
		' The source eurodepositi is the only amount read. If IsNothing.IsNt reports it empty, no
		' row is written and AggiornaProgressivoPrimaNotaserie is not called.
		If IsNothing.IsNt(rrcd0("eurodepositi").Value) Then Exit Sub

        ' Runs before either row is built; both rows then store iii as their numerotransazione.
        AggiornaProgressivoPrimaNotaserie(iii)
        ' dobbiamo inserire la prima nota di destinazione
        rrcd4.AddNew()
        rrcd4("dataTransazione").Value = rrcd0("dataTransazione").Value
        rrcd4("Description").Value = rrcd0("Description").Value
       
        rrcd4("DataReport").Value = rrcd0("DataReport").Value
        rrcd4("idContatto").Value = 0
        rrcd4("idsedecompetenza").Value = rrcd0("idsedecompetenza").Value
        ' abbiamo depositi o prelievi
        If Not IsNothing.IsNt(AvereOrigine.Text) Then
            ' In the Avere case this transit row carries the amount as a withdrawal. For example,
            ' with currency 1001 and a source amount of 200, europrelievi becomes 200 and
            ' eurodepositi 0.
            If C_Valuta = 1001 Then
                rrcd4("importodepositi").Value = 0
                rrcd4("importoprelievi").Value = 0
                rrcd4("eurodepositi").Value = 0
                rrcd4("europrelievi").Value = rrcd0("eurodepositi").Value
            Else
                rrcd4("importodepositi").Value = 0
                rrcd4("importoprelievi").Value = rrcd0("eurodepositi").Value
                ' Converts using DataReport and the currency code in ValutaOrigine. The deposit
                ' column is converted as well, from the 0 just set.
                rrcd4("europrelievi").Value = F_CambioInforEuro((rrcd4("importoprelievi").Value), rrcd4("DataReport").Value, ValutaOrigine.Text)
                rrcd4("eurodepositi").Value = F_CambioInforEuro((rrcd4("importodepositi").Value), rrcd4("DataReport").Value, ValutaOrigine.Text)
            End If

        ElseIf Not IsNothing.IsNt(DareOrigine.Text) Then
            ' Mirrors the Avere case, putting the amount on the deposit side of the transit row.
            If C_Valuta = 1001 Then
                rrcd4("importodepositi").Value = 0
                rrcd4("importoprelievi").Value = 0
                rrcd4("eurodepositi").Value = rrcd0("eurodepositi").Value
                rrcd4("europrelievi").Value = 0
            Else
                rrcd4("importodepositi").Value = rrcd0("eurodepositi").Value
                rrcd4("importoprelievi").Value = 0
                rrcd4("europrelievi").Value = F_CambioInforEuro((rrcd4("importoprelievi").Value), rrcd4("DataReport").Value, ValutaOrigine.Text)
                rrcd4("eurodepositi").Value = F_CambioInforEuro((rrcd4("importodepositi").Value), rrcd4("DataReport").Value, ValutaOrigine.Text)
            End If
        End If
        ' abbiamo depositi o prelievi
        If rrcd4("europrelievi").Value < 0 Then rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1 : rrcd4("europrelievi").Value = 0
        ' With the line above, these four checks move a negative amount to the opposite column as
        ' a positive one. For example, europrelievi of -50 becomes eurodepositi 50 with
        ' europrelievi 0.
        If rrcd4("eurodepositi").Value < 0 Then rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1 : rrcd4("eurodepositi").Value = 0
        If rrcd4("importoprelievi").Value < 0 Then rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1 : rrcd4("importoprelievi").Value = 0
        If rrcd4("importodepositi").Value < 0 Then rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1 : rrcd4("importodepositi").Value = 0

        rrcd4("idsedeamm").Value = C_sedeAmmOrigine

        ' IdGruppo and idprogetto are looked up from the account just assigned, so idconto must be
        ' set before them.
        rrcd4("idconto").Value = C_contoTransitorio
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4("IdValuta").Value = C_Valuta
        rrcd4("idsede").Value = Id_SedeGlobale
        rrcd4("idprogetto").Value = Progetto_Collegato(rrcd4("idconto").Value)
        rrcd4("numerotransazione").Value = iii
        rrcd4("Ref_Nr").Value = Nrmov.Text

        rrcd4("idprogettorendiconto").Value = rrcd0("idprogettorendiconto").Value


        ' The default error handling stays active for the rest of the routine, including both
        ' Update calls and the whole second line. Any failing assignment after this point is
        ' raised to the caller.
        On Error GoTo 0

        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0
        ' For currency 1001 the currency columns are overwritten with the already sign-corrected
        ' euro columns, so the two sets match.
        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

        ' Saves the transit row before AddNew starts the second one.
        rrcd4.Update()

        '--------------------------
        ' memorizziamo nel secondo conto della sede amministrativa

        ' dobbiamo inserire la prima nota di destinazione
        rrcd4.AddNew()


        ' This row repeats the first with deposit and withdrawal swapped. In the Avere case a 200
        ' withdrawal on the transit account pairs with a 200 deposit here.
        rrcd4("idsedeamm").Value = C_sedeAmmOrigine
        rrcd4("dataTransazione").Value = rrcd0("dataTransazione").Value

        rrcd4("DataReport").Value = rrcd0("DataReport").Value
        rrcd4("Description").Value = rrcd0("Description").Value
 
        rrcd4("idContatto").Value = 0
        rrcd4("idsedecompetenza").Value = rrcd0("idsedecompetenza").Value
        ' abbiamo depositi o prelievi

        If Not IsNothing.IsNt(AvereOrigine.Text) Then
            If C_Valuta = 1001 Then
                rrcd4("importodepositi").Value = 0
                rrcd4("importoprelievi").Value = 0
                rrcd4("eurodepositi").Value = rrcd0("eurodepositi").Value
                rrcd4("europrelievi").Value = 0
            Else
                rrcd4("importodepositi").Value = rrcd0("eurodepositi").Value
                rrcd4("importoprelievi").Value = 0
                rrcd4("europrelievi").Value = F_CambioInforEuro((rrcd4("importoprelievi").Value), rrcd4("DataReport").Value, ValutaOrigine.Text)
                rrcd4("eurodepositi").Value = F_CambioInforEuro((rrcd4("importodepositi").Value), rrcd4("DataReport").Value, ValutaOrigine.Text)

            End If

        ElseIf Not IsNothing.IsNt(DareOrigine.Text) Then
            If C_Valuta = 1001 Then
                rrcd4("importodepositi").Value = 0
                rrcd4("importoprelievi").Value = 0
                rrcd4("eurodepositi").Value = 0
                rrcd4("europrelievi").Value = rrcd0("eurodepositi").Value
            Else

                rrcd4("importodepositi").Value = 0
                rrcd4("importoprelievi").Value = rrcd0("eurodepositi").Value

                rrcd4("europrelievi").Value = F_CambioInforEuro((rrcd4("importoprelievi").Value), rrcd4("DataReport").Value, ValutaOrigine.Text)
                rrcd4("eurodepositi").Value = F_CambioInforEuro((rrcd4("importodepositi").Value), rrcd4("DataReport").Value, ValutaOrigine.Text)
            End If

        End If
        ' abbiamo depositi o prelievi
        If rrcd4("europrelievi").Value < 0 Then rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1 : rrcd4("europrelievi").Value = 0
        If rrcd4("eurodepositi").Value < 0 Then rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1 : rrcd4("eurodepositi").Value = 0
        If rrcd4("importoprelievi").Value < 0 Then rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1 : rrcd4("importoprelievi").Value = 0
        If rrcd4("importodepositi").Value < 0 Then rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1 : rrcd4("importodepositi").Value = 0

        ' Unlike the first row, this one is posted to the source movement's own idconto.
        rrcd4("idconto").Value = rrcd0("idconto").Value
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4("IdValuta").Value = C_Valuta
        rrcd4("idsede").Value = Id_SedeGlobale
        rrcd4("idprogetto").Value = Progetto_Collegato(rrcd4("idconto").Value)
        rrcd4("idsedecompetenza").Value = rrcd0("idsedecompetenza").Value
        rrcd4("numerotransazione").Value = iii
        rrcd4("Ref_Nr").Value = Nrmov.Text

        rrcd4("idprogettorendiconto").Value = rrcd0("idprogettorendiconto").Value
        ' Only this second row stores C_Donor in idprogettoadmin.
        rrcd4("idprogettoadmin").Value = C_Donor


        On Error GoTo 0

        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0
        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

        ' Saves the second row, linked to the first through the shared numerotransazione and
        ' Ref_Nr.
        rrcd4.Update()


    End Sub
End Class
