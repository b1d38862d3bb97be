' Sets the visible captions of the Project form's Command2 button and its numbered labels to one
' of five languages, based on the client language code held in Id_LinguaClient. A single routine
' reads that code twice. The first Select Case fills Command2 and Label1 through Label35. The
' second, separate Select Case fills only Label57. Any code other than the four explicit ones
' produces the Italian captions. Errors are suppressed, so the routine never raises to its caller.
Imports System
Imports System.Data.OleDb
Imports System.Data.Sql
Imports System.Data.SqlClient

Partial Friend Class Project
    Inherits System.Windows.Forms.Form

#Region "Translate for this form"
    ''' <summary>
    ''' Each call overwrites the current caption of every control it touches, so calling it again
    ''' after Id_LinguaClient changes fully re-labels the form, and calling it twice with the same
    ''' code changes nothing. Only Text properties are assigned, so control sizes, positions and
    ''' values stay untouched and any truncation of a long caption depends on the label's own
    ''' layout.
    ''' </summary>
    Private Sub TraduciFormProject()
        '...Imposto  Label richiedenti traduzione

        On Error Resume Next

        ' The match is an exact string comparison against four two-letter codes. An empty string,
        ' Nothing or any other value does not fail; it reaches the Case Else branch instead.
        Select Case Id_LinguaClient
            ' Every language branch assigns the same set of controls, Command2 plus Label1 to
            ' Label35. A control added to the form must be given a caption in all five branches
            ' here, or it keeps whatever text it had before the call, which can come from a
            ' previously applied language.
            Case "EN"
                '---INGLESE----
                Command2.Text = "Insert Financial Line"
                Label1.Text = "Kind"
                Label10.Text = "On-site collection"
                Label11.Text = "Date"
                Label12.Text = "Branch"
                Label13.Text = "Project"
                Label14.Text = "Financial line"
                Label15.Text = "Short Name"
                Label16.Text = "Rev."
                Label17.Text = "Extension"
                Label18.Text = "Use InforEuro"
                Label19.Text = "Quote - Own"
                Label2.Text = "Number"
                Label20.Text = "Other's %"
                Label21.Text = "Project"
                Label22.Text = "Days useful for presentation to the Donor Report"
                Label23.Text = "Audit Report"
                Label24.Text = "Budget's Curr"
                Label25.Text = "Country"
                Label26.Text = "P and L - Area of Activity"
                Label27.Text = "Partner's %"
                Label28.Text = "Interims - Filter"
                Label29.Text = "Main Project Grouping Statements"
                Label3.Text = "Budget"
                Label30.Text = "Days Final Report to the Donor"
                Label31.Text = "Co-financed"
                Label32.Text = "Total from donors"
                Label33.Text = "Donor contribution"
                Label34.Text = "Field"
                Label35.Text = "End of month"
                Label4.Text = "Start Date"
                Label5.Text = "End Date"
                Label6.Text = "Report every "
                Label7.Text = "Project location (up to 255 characters)"
                Label8.Text = "Kind of Project (max 255 char)"
                Label9.Text = "Intervention Sector"


            ' Chosen only when the code is exactly "ES"; like each branch, it ends implicitly at
            ' the next Case, with no fall-through into the following language.
            Case "ES"
                '---en ESPAÑOL----
                Command2.Text = "Insertar línea Financiera"
                Label1.Text = "Tipo"
                Label10.Text = "Recogida in situ"
                Label11.Text = "Fecha"
                Label12.Text = "Rama"
                Label13.Text = "ID proyecto"
                Label14.Text = "Línea financiera"
                Label15.Text = "Título abreviado"
                Label16.Text = "Enm."
                Label17.Text = "Extensión"
                Label18.Text = "Uso InforEuro"
                Label19.Text = "% - Ong"
                Label2.Text = "Número"
                Label20.Text = "Cuota Otro"
                Label21.Text = "Proyecto"
                Label22.Text = "Días útiles para la presentación del Informe de Donantes"
                Label23.Text = "Auditoría Informe"
                Label24.Text = "Moneda Informe"
                Label25.Text = "Pays"
                Label26.Text = "Área actividades"
                Label27.Text = "% del Socio"
                Label28.Text = "Interinos - Filtro"
                Label29.Text = "Proyecto Principale por Agrupación"
                Label3.Text = "Presupuesto"
                Label30.Text = "Días Informe Final al Donante"
                Label31.Text = "Cofinanciada"
                Label32.Text = "Totales Doadores"
                Label33.Text = "Contribuciones Donantes"
                Label34.Text = "Rama Adm."
                Label35.Text = "Fin de mes"
                Label4.Text = "Fecha de inicio"
                Label5.Text = "Fecha Final"
                Label6.Text = "Informar cada meses"
                Label7.Text = "Ubicación del proyecto (hasta 255 caracteres)"
                Label8.Text = "Tipo de proyecto (hasta 255 car.)"
                Label9.Text = "Sector de Intervención"

            ' The code tested here is "PO", not a country code, so a caller passing a different
            ' Portuguese code gets the Italian captions from Case Else.
            Case "PO"
                '---BRASIL----
                Command2.Text = "Insira Linha Financeiro"
                Label1.Text = "Tipo"
                Label10.Text = "Coleta no local"
                Label11.Text = "Data"
                Label12.Text = "Filial"
                Label13.Text = "Projeto Id"
                Label14.Text = "Linha Financeiro"
                Label15.Text = "Título curto"
                Label16.Text = "Rev."
                Label17.Text = "Extensão"
                Label18.Text = "Use InforEuro"
                Label19.Text = "Taxar Ong"
                Label2.Text = "Número"
                Label20.Text = "Taxa Outros"
                Label21.Text = "Projeto"
                Label22.Text = "Dias úteis para a apresentação do Relatório de Doadores"
                Label23.Text = "Declaração de Auditoria"
                Label24.Text = "Moeda orcam."
                Label25.Text = "Paìs"
                Label26.Text = "Área de Atividades Financeiras"
                Label27.Text = "% C/Part"
                Label28.Text = "Interinos - Filtro"
                Label29.Text = "Projetos Diretor de Agrupamento"
                Label3.Text = "Orçamento"
                Label30.Text = "Dias Relatório Final do Doador"
                Label31.Text = "Co-financiado"
                Label32.Text = "Total de Doador"
                Label33.Text = "Contribuição Donor"
                Label34.Text = "Filial debitado"
                Label35.Text = "Fim do mês"
                Label4.Text = "Data de início"
                Label5.Text = "Data Final"
                Label6.Text = "Reportar cada mês"
                Label7.Text = "Localização do projeto (até 255 caracteres)"
                Label8.Text = "Tipo de projeto (até 255 car)"
                Label9.Text = "Setor de Intervenção"


            ' French captions; the only branch that builds a caption by concatenation rather than
            ' a single literal.
            Case "FR"
                '---FRENCH----
                Command2.Text = "Insérez financière Ligne"
                Label1.Text = "Types"
                Label10.Text = "Collecte sur place"
                Label11.Text = "Date"
                Label12.Text = "Branche"
                Label13.Text = "ID Projet"
                Label14.Text = "Ligne Financiers"
                Label15.Text = "Titre abrégé"
                Label16.Text = "Rév."
                Label17.Text = "Extension"
                Label18.Text = "Utilisez InforEuro"
                Label19.Text = "Taux Ong"
                Label2.Text = "Nombre"
                Label20.Text = "Taux Autres"
                Label21.Text = "Projet"
                Label22.Text = "Jours utiles pour la présentation du rapport des bailleurs de fonds"
                Label23.Text = "Audit de vérification"
                Label24.Text = "Rapport devise"
                Label25.Text = "Pays"
                Label26.Text = "Zone d'Activités financières"
                Label27.Text = "Taux C/Partie"
                Label28.Text = "Intérimaires - Filtrer"
                Label29.Text = "Principal projet de regroupement des instructions"
                Label3.Text = "Budget"
                Label30.Text = "Jours rapport final au Donateur"
                Label31.Text = "Cofinancé"
                Label32.Text = "Total de donateur"
                Label33.Text = "Contribution des donateurs"
                Label34.Text = "Branche Adm"
                Label35.Text = "Fin du mois"
                Label4.Text = "Date de début"
                Label5.Text = "Date de fin"
                Label6.Text = "Signaler chaque mois"
                ' ChrW(160) is the Unicode non-breaking space, so when the label wraps, "255" and
                ' "caractères" stay on the same line; for example, a narrow label breaks before
                ' "(jusqu'à" or before "255" but never between the number and the word.
                Label7.Text = "Emplacement du projet (jusqu'à 255" & ChrW(160) & "caractères)"
                Label8.Text = "Type de projet (jusqu'à 255 car.)"
                Label9.Text = "Secteur d'intervention"

            ' This branch is both the Italian set and the fallback for any unrecognised code. For
            ' example, with Id_LinguaClient = "DE", Label2 becomes "Numero" and Command2 becomes
            ' "Inserisci Linea Finanziaria".
            Case Else
                '---ITALIANO----
                Command2.Text = "Inserisci Linea Finanziaria"
                Label1.Text = "Tipo"
                Label10.Text = "Incasso In Loco"
                Label11.Text = "Data"
                Label12.Text = "Sede"
                Label13.Text = "Id progetto"
                Label14.Text = "Donor"
                Label15.Text = "Titolo breve"
                Label16.Text = "Rev."
                Label17.Text = "Estensione"
                Label18.Text = "Usa InforEuro"
                Label19.Text = "Quota Ong"
                Label2.Text = "Numero"
                Label20.Text = "Quota Altri"
                Label21.Text = "Progetto"
                Label22.Text = "Giorni utili per presentazione  Report al Donor"
                Label23.Text = "Audit Rendiconto"
                Label24.Text = "Valuta Report"
                Label25.Text = "Stato"
                Label26.Text = "Area Attività Bilanci"
                Label27.Text = "Quota C/Parte"
                Label28.Text = "Interims - Filter"
                Label29.Text = "Progetto Principale per Raggruppamento Rendiconti"
                Label3.Text = "Budget"
                Label30.Text = "Giorni Final Report al Donor"
                Label31.Text = "Cofinanziato"
                Label32.Text = "Totali Apporti"
                Label33.Text = "Apporto Donor"
                Label34.Text = "Sede Secondaria"
                Label35.Text = "Fine Mese"
                Label4.Text = "Data avvio"
                Label5.Text = "Data Fine"
                Label6.Text = "Report ogni mesi"
                Label7.Text = "Località Progetto  (sino a  255 caratteri)"
                Label8.Text = "Tipo di progetto  (sino a  255 caratteri)"
                Label9.Text = "Settore Intervento"
        End Select


        ' Label57 is handled in its own Select Case on the same variable, with the same four codes
        ' and the same Italian fallback, so both blocks always pick matching languages for a given
        ' value. A new language must be added to both blocks, or Label57 alone will show Italian.
        Select Case Id_LinguaClient
            Case "EN"
                Label57.Text = "Rates to be Applied"
            Case "ES"
                Label57.Text = "Qué tasa"
            Case "PO"
                Label57.Text = "Qual a taxa"
            Case "FR"
                Label57.Text = "Quel tarif"
            ' The fallback wording here ("Tasso Cambio Progetto") is longer than the other four
            ' captions for Label57, so a label sized for the shorter texts may not fit it fully.
            Case Else
                Label57.Text = "Tasso Cambio Progetto"
        End Select

    End Sub
#End Region
End Class
