' Holds state shared across this partial class: a PDF document object, a template folder path, the
' TEMP folder, two form instances, and text fields for company, intermediary and signature data.
' The only method shown checks that a folder holds the twelve template files 1.pdf through 12.pdf.
Imports System.IO

Partial Public Class clsStampaModelloOrdinario
    Dim PDFPrincipale As PDFCreatorPilotLib.PDFDocument4 = Nothing
    Dim IDs As String = ""
    ''' <summary>
    ''' Read once, when the instance is created; it is Nothing if the TEMP variable is not set.
    ''' </summary>
    Dim StrTmp As String = System.Environment.GetEnvironmentVariable("TEMP")
    Dim PathModelli As String = ""
    Dim FrmL As New frmLista()
    ''' <summary>
    ''' The upper bound is 16, so each of these arrays has 17 elements, indexed 0 to 16.
    ''' </summary>
    Dim CFAZ(16) As String
    Dim CFSPEZZATO(16) As String
    Dim CFAZINTERO As String
    Dim DENOMINAZIONEAZ As String
    Dim NOMEAZ As String
    Dim TELAZ As String
    Dim EMAILAZ As String
    Dim CFINTERMEDIARIO As String
    Dim FiltroSingoloProgressivo As String
    Dim Pagine As Long
    Dim frmProg As New frmProgresso
    Dim FIRMA As String
    Dim FIRMAINT As String

    ''' <summary>
    ''' Checks the files in order from 1 to 12 and returns False at the first missing one. It
    ''' returns True only if all twelve exist.
    ''' </summary>
    Private Function ControllaEsistenzaModelli(Pathm As String) As Boolean
        Dim Ris As Boolean
        Ris = File.Exists(Pathm & "\1.pdf")
        If Ris = False Then
            Return False
        End If
        Ris = File.Exists(Pathm & "\2.pdf")
        If Ris = False Then
            Return False
        End If
        Ris = File.Exists(Pathm & "\3.pdf")
        If Ris = False Then
            Return False
        End If
        Ris = File.Exists(Pathm & "\4.pdf")
        If Ris = False Then
            Return False
        End If
        Ris = File.Exists(Pathm & "\5.pdf")
        If Ris = False Then
            Return False
        End If
        Ris = File.Exists(Pathm & "\6.pdf")
        If Ris = False Then
            Return False
        End If
        Ris = File.Exists(Pathm & "\7.pdf")
        If Ris = False Then
            Return False
        End If
        Ris = File.Exists(Pathm & "\8.pdf")
        If Ris = False Then
            Return False
        End If
        Ris = File.Exists(Pathm & "\9.pdf")
        If Ris = False Then
            Return False
        End If
        Ris = File.Exists(Pathm & "\10.pdf")
        If Ris = False Then
            Return False
        End If
        Ris = File.Exists(Pathm & "\11.pdf")
        If Ris = False Then
            Return False
        End If
        Ris = File.Exists(Pathm & "\12.pdf")
        If Ris = False Then
            Return False
        End If
        Return True
    End Function

End Class
