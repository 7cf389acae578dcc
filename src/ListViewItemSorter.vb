' Orders ListView items by comparing the text of one subitem column, fixed at construction, with
' culture-sensitive String.Compare, so a list can sort on any column.
Option Explicit On 
Option Strict On

Imports System.Windows.Forms
Imports System.Collections

Public Class ListViewItemSorter
    Implements IComparer

    Private _Column As Integer

    Public Sub New(ByVal Column As Integer)
        _Column = Column
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Return String.Compare(CType(x, ListViewItem).SubItems(_Column).Text, CType(y, ListViewItem).SubItems(_Column).Text)
    End Function

End Class
