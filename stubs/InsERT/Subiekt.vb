' Stand-in for Subiekt GT's Sfera API (InsERT), which can't be had here. It works on the same
' database through SqlClient. Only the members the program calls exist.
Imports System.Data.SqlClient

''' <summary>A running Subiekt: holds the open connection until Zakoncz.</summary>
Public Class Subiekt
    Private ReadOnly con As SqlConnection
    Public ReadOnly Property Okno As New Okno
    Public ReadOnly Property SuDokumentyManager As SuDokumentyManager

    Friend Sub New(polaczenie As SqlConnection)
        con = polaczenie
        SuDokumentyManager = New SuDokumentyManager(con)
    End Sub

    Public Sub Zakoncz()
        con.Dispose()
    End Sub
End Class

''' <summary>The main window; there is none, so its visibility is only kept.</summary>
Public Class Okno
    Public Property Widoczne As Boolean = True
End Class

Public Class SuDokumentyManager
    Private ReadOnly con As SqlConnection

    Friend Sub New(polaczenie As SqlConnection)
        con = polaczenie
    End Sub

    ''' <summary>Reads the document with dok_Id = id and its lines; throws if there is none.</summary>
    Public Function WczytajDokument(id As Integer) As SuDokument
        Return New SuDokument(con, id)
    End Function
End Class
