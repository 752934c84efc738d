''' <summary>
''' Never shown: its list holds the page files of a print (text) with their 3-digit position
''' (sub-item), in the order they are merged.
''' </summary>
Public Class frmLista
    Inherits System.Windows.Forms.Form

    Friend WithEvents lstvLista As New ListView With {.View = View.Details}

    Public Sub New()
        lstvLista.Columns.Add("File")
        lstvLista.Columns.Add("Posizione")
        Controls.Add(lstvLista)
    End Sub

    ''' <summary>Puts the pages in position order.</summary>
    Public Sub OrdinaLista()
        Dim Pagine As New List(Of ListViewItem)(lstvLista.Items.Cast(Of ListViewItem)())
        Pagine.Sort(Function(a, b) String.CompareOrdinal(a.SubItems(1).Text, b.SubItems(1).Text))
        lstvLista.Items.Clear()
        lstvLista.Items.AddRange(Pagine.ToArray())
    End Sub

End Class
