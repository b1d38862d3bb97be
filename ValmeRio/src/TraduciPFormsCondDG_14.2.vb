' Relabels the column headers of the data grids on several exchange-rate forms to match the client
' language held in Id_LinguaClient. Each public sub handles one form. It first calls IsLd with
' that form's name and leaves at once when the answer is False, so any sub can be called whether
' or not its form is up. Inside, a Select Case on the language code picks one of five fixed header
' sets: "EN", "ES", "PO", "FR", or the Case Else set, which is in Italian. Nothing is stored here
' and the subs only write HeaderText, so they can run in any order and be repeated, but each must
' run after its grid's columns exist for the captions to land.
Partial Module TraduciPFormsCondDG_14

    ''' <summary>
    ''' Labels six columns of CambiFissi's DataGrid1. The captions match
    ''' TraduciFormDataGrid_CambiTabella's, with an extra "Report C" column at index 2 that pushes
    ''' currency, the date range and the rate one index to the right.
    ''' </summary>
    Public Sub TraduciFormDataGrid_CambiFissi()
        ' Because errors are resumed, an assignment that fails, for example on a grid with fewer
        ' than seven columns or no columns yet, is skipped while the remaining lines still run.
        ' The grid can then end up partly relabeled, and no error reaches the caller.
        On Error Resume Next
        ' When IsLd returns False for this name, the sub exits before any reference to CambiFissi,
        ' so the form is left untouched. The name is a literal kept apart from the form reference
        ' below, so renaming the form means changing both.
        If IsLd("CambiFissi") = False Then Exit Sub
        ' Only "EN", "ES", "PO" and "FR" pick their own branch. Any other value of
        ' Id_LinguaClient, such as "DE", falls to Case Else, so Columns(1) becomes "Progetto".
        Select Case Id_LinguaClient
            Case "EN"
                ' Writing starts at index 1 in every branch, so Columns(0) keeps whatever header
                ' it already has.
                CambiFissi.DataGrid1.Columns(1).HeaderText = "Project"
                CambiFissi.DataGrid1.Columns(2).HeaderText = "Report C"
                CambiFissi.DataGrid1.Columns(3).HeaderText = "Currency"
                CambiFissi.DataGrid1.Columns(4).HeaderText = "From"
                CambiFissi.DataGrid1.Columns(5).HeaderText = "Until"
                CambiFissi.DataGrid1.Columns(6).HeaderText = "Exchange rate used"

            Case "ES"
                CambiFissi.DataGrid1.Columns(1).HeaderText = "Proyecto"
                CambiFissi.DataGrid1.Columns(2).HeaderText = "Informe C"
                CambiFissi.DataGrid1.Columns(3).HeaderText = "Moneda"
                CambiFissi.DataGrid1.Columns(4).HeaderText = "Desde"
                CambiFissi.DataGrid1.Columns(5).HeaderText = "Hasta"
                CambiFissi.DataGrid1.Columns(6).HeaderText = "Tipo de cambio utilizado"

            Case "PO"
                CambiFissi.DataGrid1.Columns(1).HeaderText = "Projeto"
                CambiFissi.DataGrid1.Columns(2).HeaderText = "Relatório C"
                CambiFissi.DataGrid1.Columns(3).HeaderText = "Moeda"
                CambiFissi.DataGrid1.Columns(4).HeaderText = "De"
                CambiFissi.DataGrid1.Columns(5).HeaderText = "Até"
                CambiFissi.DataGrid1.Columns(6).HeaderText = "Taxa de câmbio utilizada"

            Case "FR"
                CambiFissi.DataGrid1.Columns(1).HeaderText = "Projet"
                CambiFissi.DataGrid1.Columns(2).HeaderText = "Rapport C"
                CambiFissi.DataGrid1.Columns(3).HeaderText = "Monnaie"
                CambiFissi.DataGrid1.Columns(4).HeaderText = "De"
                CambiFissi.DataGrid1.Columns(5).HeaderText = "Jusqu"
                CambiFissi.DataGrid1.Columns(6).HeaderText = "Taux de change utilisé"

            ' This set serves every code not listed above, so a new language needs its own Case
            ' placed before it; otherwise it shows these Italian captions without any notice.
            Case Else
                CambiFissi.DataGrid1.Columns(1).HeaderText = "Progetto"
                CambiFissi.DataGrid1.Columns(2).HeaderText = "Report C"
                CambiFissi.DataGrid1.Columns(3).HeaderText = "Valuta"
                CambiFissi.DataGrid1.Columns(4).HeaderText = "Da "
                CambiFissi.DataGrid1.Columns(5).HeaderText = "Sino"
                CambiFissi.DataGrid1.Columns(6).HeaderText = "Tasso di cambio utilizzato"

        End Select
    End Sub

    ''' <summary>
    ''' Labels six columns of cambInfoEuro's DataGrid1: ISO currency, from and until dates, rate,
    ''' and two check columns. Per language, the captions are word for word those of
    ''' TraduciFormDataGrid_cambInfoEuroInterroga and TraduciFormDataGrid_cambiUic. Each sub holds
    ''' its own copy, so editing a caption here leaves the other forms unchanged.
    ''' </summary>
    Public Sub TraduciFormDataGrid_cambInfoEuro()
        On Error Resume Next
        ' The same guard as in every sub: a False answer from IsLd ends the call before
        ' cambInfoEuro is referenced.
        If IsLd("cambInfoEuro") = False Then Exit Sub
        Select Case Id_LinguaClient
            Case "EN"
                cambInfoEuro.DataGrid1.Columns(1).HeaderText = "Iso Curr"
                cambInfoEuro.DataGrid1.Columns(2).HeaderText = "From"
                cambInfoEuro.DataGrid1.Columns(3).HeaderText = "Until"
                cambInfoEuro.DataGrid1.Columns(4).HeaderText = "Exch.Rate"
                ' Index 5 carries the doubled-entry caption and index 6 the date-error caption.
                ' Their translations differ in length, from "Dupl." to "Duplicado", so the header
                ' width shown depends on the language.
                cambInfoEuro.DataGrid1.Columns(5).HeaderText = "Doubled"
                cambInfoEuro.DataGrid1.Columns(6).HeaderText = "Err Dates"

            Case "ES"
                cambInfoEuro.DataGrid1.Columns(1).HeaderText = "Iso Curr"
                cambInfoEuro.DataGrid1.Columns(2).HeaderText = "Desde"
                cambInfoEuro.DataGrid1.Columns(3).HeaderText = "Hasta"
                cambInfoEuro.DataGrid1.Columns(4).HeaderText = "Tasa cambio"
                cambInfoEuro.DataGrid1.Columns(5).HeaderText = "Duplo"
                cambInfoEuro.DataGrid1.Columns(6).HeaderText = "Fecha Err"

            Case "PO"
                cambInfoEuro.DataGrid1.Columns(1).HeaderText = "Iso Moeda"
                cambInfoEuro.DataGrid1.Columns(2).HeaderText = "De"
                cambInfoEuro.DataGrid1.Columns(3).HeaderText = "Até"
                cambInfoEuro.DataGrid1.Columns(4).HeaderText = "Taxa câmbio"
                cambInfoEuro.DataGrid1.Columns(5).HeaderText = "Duplicado"
                cambInfoEuro.DataGrid1.Columns(6).HeaderText = "Data Err"

            Case "FR"
                cambInfoEuro.DataGrid1.Columns(1).HeaderText = "Taux Iso"
                cambInfoEuro.DataGrid1.Columns(2).HeaderText = "De"
                cambInfoEuro.DataGrid1.Columns(3).HeaderText = "Jusqu"
                cambInfoEuro.DataGrid1.Columns(4).HeaderText = "Taux de change"
                cambInfoEuro.DataGrid1.Columns(5).HeaderText = "Double"
                cambInfoEuro.DataGrid1.Columns(6).HeaderText = "Date err"

            ' The Italian captions used for any unlisted language code. "Da " keeps its trailing
            ' space exactly as written.
            Case Else
                cambInfoEuro.DataGrid1.Columns(1).HeaderText = "Iso Valuta"
                cambInfoEuro.DataGrid1.Columns(2).HeaderText = "Da "
                cambInfoEuro.DataGrid1.Columns(3).HeaderText = "Sino"
                cambInfoEuro.DataGrid1.Columns(4).HeaderText = "Tasso Cambio"
                cambInfoEuro.DataGrid1.Columns(5).HeaderText = "Dupl."
                cambInfoEuro.DataGrid1.Columns(6).HeaderText = "Data Err"

        End Select
    End Sub

    ''' <summary>
    ''' Sets only columns 1 to 4 of cambInfoEuroImportaCsv's DataGrid1, reusing the first four
    ''' captions of TraduciFormDataGrid_cambInfoEuro. No header is written for the doubled or
    ''' date-error columns, so any column past index 4 keeps its existing header in every language.
    ''' </summary>
    Public Sub TraduciFormDataGrid_cambInfoEuroImportaCsv()
        On Error Resume Next
        If IsLd("cambInfoEuroImportaCsv") = False Then Exit Sub
        Select Case Id_LinguaClient
            Case "EN"
                cambInfoEuroImportaCsv.DataGrid1.Columns(1).HeaderText = "Iso Curr"
                cambInfoEuroImportaCsv.DataGrid1.Columns(2).HeaderText = "From"
                cambInfoEuroImportaCsv.DataGrid1.Columns(3).HeaderText = "Until"
                ' Like every branch of this sub, EN stops at index 4. Unlike the cambInfoEuro sub,
                ' there is no blank separator line after this last branch, which has no effect on
                ' behaviour.
                cambInfoEuroImportaCsv.DataGrid1.Columns(4).HeaderText = "Exch.Rate"

            Case "ES"
                cambInfoEuroImportaCsv.DataGrid1.Columns(1).HeaderText = "Iso Curr"
                cambInfoEuroImportaCsv.DataGrid1.Columns(2).HeaderText = "Desde"
                cambInfoEuroImportaCsv.DataGrid1.Columns(3).HeaderText = "Hasta"
                cambInfoEuroImportaCsv.DataGrid1.Columns(4).HeaderText = "Tasa cambio"

            Case "PO"
                cambInfoEuroImportaCsv.DataGrid1.Columns(1).HeaderText = "Iso Moeda"
                cambInfoEuroImportaCsv.DataGrid1.Columns(2).HeaderText = "De"
                cambInfoEuroImportaCsv.DataGrid1.Columns(3).HeaderText = "Até"
                cambInfoEuroImportaCsv.DataGrid1.Columns(4).HeaderText = "Taxa câmbio"

            Case "FR"
                cambInfoEuroImportaCsv.DataGrid1.Columns(1).HeaderText = "Taux Iso"
                cambInfoEuroImportaCsv.DataGrid1.Columns(2).HeaderText = "De"
                cambInfoEuroImportaCsv.DataGrid1.Columns(3).HeaderText = "Jusqu"
                cambInfoEuroImportaCsv.DataGrid1.Columns(4).HeaderText = "Taux de change"

            Case Else
                cambInfoEuroImportaCsv.DataGrid1.Columns(1).HeaderText = "Iso Valuta"
                cambInfoEuroImportaCsv.DataGrid1.Columns(2).HeaderText = "Da "
                cambInfoEuroImportaCsv.DataGrid1.Columns(3).HeaderText = "Sino"
                cambInfoEuroImportaCsv.DataGrid1.Columns(4).HeaderText = "Tasso Cambio"
        End Select
    End Sub

    ''' <summary>
    ''' Works like TraduciFormDataGrid_cambInfoEuro but writes to the grid named DataGridCambi on
    ''' cambInfoEuroInterroga, not to a DataGrid1. The six captions per language are the same as
    ''' cambInfoEuro's.
    ''' </summary>
    Public Sub TraduciFormDataGrid_cambInfoEuroInterroga()
        On Error Resume Next
        If IsLd("cambInfoEuroInterroga") = False Then Exit Sub
        Select Case Id_LinguaClient
            Case "EN"
                ' In English, indices 1 to 6 read "Iso Curr", "From", "Until", "Exch.Rate",
                ' "Doubled" and "Err Dates". The other branches keep this same order.
                cambInfoEuroInterroga.DataGridCambi.Columns(1).HeaderText = "Iso Curr"
                cambInfoEuroInterroga.DataGridCambi.Columns(2).HeaderText = "From"
                cambInfoEuroInterroga.DataGridCambi.Columns(3).HeaderText = "Until"
                cambInfoEuroInterroga.DataGridCambi.Columns(4).HeaderText = "Exch.Rate"
                cambInfoEuroInterroga.DataGridCambi.Columns(5).HeaderText = "Doubled"
                cambInfoEuroInterroga.DataGridCambi.Columns(6).HeaderText = "Err Dates"

            Case "ES"
                cambInfoEuroInterroga.DataGridCambi.Columns(1).HeaderText = "Iso Curr"
                cambInfoEuroInterroga.DataGridCambi.Columns(2).HeaderText = "Desde"
                cambInfoEuroInterroga.DataGridCambi.Columns(3).HeaderText = "Hasta"
                cambInfoEuroInterroga.DataGridCambi.Columns(4).HeaderText = "Tasa cambio"
                cambInfoEuroInterroga.DataGridCambi.Columns(5).HeaderText = "Duplo"
                cambInfoEuroInterroga.DataGridCambi.Columns(6).HeaderText = "Fecha Err"

            Case "PO"
                cambInfoEuroInterroga.DataGridCambi.Columns(1).HeaderText = "Iso Moeda"
                cambInfoEuroInterroga.DataGridCambi.Columns(2).HeaderText = "De"
                cambInfoEuroInterroga.DataGridCambi.Columns(3).HeaderText = "Até"
                cambInfoEuroInterroga.DataGridCambi.Columns(4).HeaderText = "Taxa câmbio"
                cambInfoEuroInterroga.DataGridCambi.Columns(5).HeaderText = "Duplicado"
                cambInfoEuroInterroga.DataGridCambi.Columns(6).HeaderText = "Data Err"

            Case "FR"
                cambInfoEuroInterroga.DataGridCambi.Columns(1).HeaderText = "Taux Iso"
                cambInfoEuroInterroga.DataGridCambi.Columns(2).HeaderText = "De"
                cambInfoEuroInterroga.DataGridCambi.Columns(3).HeaderText = "Jusqu"
                cambInfoEuroInterroga.DataGridCambi.Columns(4).HeaderText = "Taux de change"
                cambInfoEuroInterroga.DataGridCambi.Columns(5).HeaderText = "Double"
                cambInfoEuroInterroga.DataGridCambi.Columns(6).HeaderText = "Date err"

            Case Else
                cambInfoEuroInterroga.DataGridCambi.Columns(1).HeaderText = "Iso Valuta"
                cambInfoEuroInterroga.DataGridCambi.Columns(2).HeaderText = "Da "
                cambInfoEuroInterroga.DataGridCambi.Columns(3).HeaderText = "Sino"
                cambInfoEuroInterroga.DataGridCambi.Columns(4).HeaderText = "Tasso Cambio"
                cambInfoEuroInterroga.DataGridCambi.Columns(5).HeaderText = "Dupl."
                cambInfoEuroInterroga.DataGridCambi.Columns(6).HeaderText = "Data Err"

        End Select
    End Sub


    ''' <summary>
    ''' Relabels five columns of CambiTabella's DataGrid1 using CambiFissi's captions without
    ''' "Report C". Every later caption therefore sits one index lower: in English, index 2 is
    ''' "Currency" here but "Report C" on CambiFissi, and index 5 is "Exchange rate used" here but
    ''' "Until" there.
    ''' </summary>
    Public Sub TraduciFormDataGrid_CambiTabella()
        On Error Resume Next
        If IsLd("CambiTabella") = False Then Exit Sub
        Select Case Id_LinguaClient
            Case "EN"
                ' No "Report C" caption appears in any branch of this sub, so the two forms' grids
                ' are told apart only by column count and positions.
                CambiTabella.DataGrid1.Columns(1).HeaderText = "Project"
                CambiTabella.DataGrid1.Columns(2).HeaderText = "Currency"
                CambiTabella.DataGrid1.Columns(3).HeaderText = "From"
                CambiTabella.DataGrid1.Columns(4).HeaderText = "Until"
                CambiTabella.DataGrid1.Columns(5).HeaderText = "Exchange rate used"

            Case "ES"
                CambiTabella.DataGrid1.Columns(1).HeaderText = "Proyecto"
                CambiTabella.DataGrid1.Columns(2).HeaderText = "Moneda"
                CambiTabella.DataGrid1.Columns(3).HeaderText = "Desde"
                CambiTabella.DataGrid1.Columns(4).HeaderText = "Hasta"
                CambiTabella.DataGrid1.Columns(5).HeaderText = "Tipo de cambio utilizado"

            Case "PO"
                CambiTabella.DataGrid1.Columns(1).HeaderText = "Projeto"
                CambiTabella.DataGrid1.Columns(2).HeaderText = "Moeda"
                CambiTabella.DataGrid1.Columns(3).HeaderText = "De"
                CambiTabella.DataGrid1.Columns(4).HeaderText = "Até"
                CambiTabella.DataGrid1.Columns(5).HeaderText = "Taxa de câmbio utilizada"

            Case "FR"
                CambiTabella.DataGrid1.Columns(1).HeaderText = "Projet"
                CambiTabella.DataGrid1.Columns(2).HeaderText = "Monnaie"
                CambiTabella.DataGrid1.Columns(3).HeaderText = "De"
                CambiTabella.DataGrid1.Columns(4).HeaderText = "Jusqu"
                CambiTabella.DataGrid1.Columns(5).HeaderText = "Taux de change utilisé"

            Case Else
                CambiTabella.DataGrid1.Columns(1).HeaderText = "Progetto"
                ' In the Italian set, "Valuta" lands at index 2, where CambiFissi puts "Report C";
                ' the same shift applies to the dates and the rate.
                CambiTabella.DataGrid1.Columns(2).HeaderText = "Valuta"
                CambiTabella.DataGrid1.Columns(3).HeaderText = "Da "
                CambiTabella.DataGrid1.Columns(4).HeaderText = "Sino"
                CambiTabella.DataGrid1.Columns(5).HeaderText = "Tasso di cambio utilizzato"

        End Select
    End Sub


    ''' <summary>
    ''' Applies the cambInfoEuro caption sets unchanged to DataGrid1 of cambiUic. With EN selected,
    ''' index 5 becomes "Doubled" and index 6 "Err Dates"; with an unlisted code, they become
    ''' "Dupl." and "Data Err".
    ''' </summary>
    Public Sub TraduciFormDataGrid_cambiUic()
        On Error Resume Next
        If IsLd("cambiUic") = False Then Exit Sub
        Select Case Id_LinguaClient
            Case "EN"
                cambiUic.DataGrid1.Columns(1).HeaderText = "Iso Curr"
                cambiUic.DataGrid1.Columns(2).HeaderText = "From"
                cambiUic.DataGrid1.Columns(3).HeaderText = "Until"
                cambiUic.DataGrid1.Columns(4).HeaderText = "Exch.Rate"
                cambiUic.DataGrid1.Columns(5).HeaderText = "Doubled"
                cambiUic.DataGrid1.Columns(6).HeaderText = "Err Dates"

            Case "ES"
                cambiUic.DataGrid1.Columns(1).HeaderText = "Iso Curr"
                cambiUic.DataGrid1.Columns(2).HeaderText = "Desde"
                cambiUic.DataGrid1.Columns(3).HeaderText = "Hasta"
                cambiUic.DataGrid1.Columns(4).HeaderText = "Tasa cambio"
                cambiUic.DataGrid1.Columns(5).HeaderText = "Duplo"
                cambiUic.DataGrid1.Columns(6).HeaderText = "Fecha Err"

            Case "PO"
                cambiUic.DataGrid1.Columns(1).HeaderText = "Iso Moeda"
                cambiUic.DataGrid1.Columns(2).HeaderText = "De"
                cambiUic.DataGrid1.Columns(3).HeaderText = "Até"
                cambiUic.DataGrid1.Columns(4).HeaderText = "Taxa câmbio"
                cambiUic.DataGrid1.Columns(5).HeaderText = "Duplicado"
                cambiUic.DataGrid1.Columns(6).HeaderText = "Data Err"

            Case "FR"
                cambiUic.DataGrid1.Columns(1).HeaderText = "Taux Iso"
                cambiUic.DataGrid1.Columns(2).HeaderText = "De"
                cambiUic.DataGrid1.Columns(3).HeaderText = "Jusqu"
                cambiUic.DataGrid1.Columns(4).HeaderText = "Taux de change"
                cambiUic.DataGrid1.Columns(5).HeaderText = "Double"
                cambiUic.DataGrid1.Columns(6).HeaderText = "Date err"

            ' As in the other subs, this branch covers every language code not matched above and
            ' writes all six Italian captions.
            Case Else
                cambiUic.DataGrid1.Columns(1).HeaderText = "Iso Valuta"
                cambiUic.DataGrid1.Columns(2).HeaderText = "Da "
                cambiUic.DataGrid1.Columns(3).HeaderText = "Sino"
                cambiUic.DataGrid1.Columns(4).HeaderText = "Tasso Cambio"
                cambiUic.DataGrid1.Columns(5).HeaderText = "Dupl."
                cambiUic.DataGrid1.Columns(6).HeaderText = "Data Err"

        End Select
    End Sub


End Module
