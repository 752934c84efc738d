' Holds the shared state of a partial class that prints PDF models, such as the main PDF document,
' the temp folder path, the models folder, the forms and the company and signature data. The shown
' function checks that a models folder contains the PDF templates numbered 1 to 8.
Imports System.IO

Partial Public Class clsStampaModelloSintetico
    Private PDFPrincipale As PDFCreatorPilotLib.PDFDocument4 = Nothing
    Private IDs As String = ""
    ''' <summary>
    ''' Read once when the instance is created, and Nothing if TEMP is not set.
    ''' </summary>
    Private StrTmp As String = Environment.GetEnvironmentVariable("TEMP")
    Private PathModelli As String = ""
    Private FrmL As New frmLista()
    ''' <summary>
    ''' An upper bound of 16 gives each array 17 elements, indexed 0 to 16.
    ''' </summary>
    Private CFAZ(16) As String, CFSPEZZATO(16) As String, CFAZINTERO As String
    Private DENOMINAZIONEAZ As String, NOMEAZ As String, TELAZ As String, EMAILAZ As String
    Private CFINTERMEDIARIO As String
    Private FiltroSingoloProgressivo As String
    Private Pagine As Long
    Private frmProg As New frmProgresso()
    Private FIRMA As String
    Private FIRMAINT As String

    ''' <summary>
    ''' Checks the files in order and stops at the first one that is missing.
    ''' </summary>
    Private Function ControllaEsistenzaModelli(ByVal Pathm As String) As Boolean
        Dim tmp As Boolean
        tmp = File.Exists(Pathm + "\1.pdf")
        ' Exit Function returns the default Boolean, False, because no return value has been set.
        If tmp = False Then Exit Function
        tmp = File.Exists(Pathm + "\2.pdf")
        If tmp = False Then Exit Function
        tmp = File.Exists(Pathm + "\3.pdf")
        If tmp = False Then Exit Function
        tmp = File.Exists(Pathm + "\4.pdf")
        If tmp = False Then Exit Function
        tmp = File.Exists(Pathm + "\5.pdf")
        If tmp = False Then Exit Function
        tmp = File.Exists(Pathm + "\6.pdf")
        If tmp = False Then Exit Function
        tmp = File.Exists(Pathm + "\7.pdf")
        If tmp = False Then Exit Function
        tmp = File.Exists(Pathm + "\8.pdf")
        If tmp = False Then Exit Function
        ' Reached only when all eight files exist, so this always returns True.
        Return tmp
    End Function

End Class
