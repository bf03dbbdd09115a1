Imports System.Threading

Public Class õ

    Public Shared ã As Integer
    Public Shared ý As Integer
    Public Shared ò As Integer
    Public Shared å As Integer
    Public Shared æ As Integer
    Public Shared é As Integer
    Public Shared ba As Form1
    Public Shared ï As System.Collections.ArrayList

    Public Shared ay As Boolean = False
    Public Shared â As Boolean = False
    Public Shared ì As Boolean = False
    Public Shared ë As Boolean = False
    Public Shared í As Byte = 0
    Public Shared ê As String = ""
    Public Shared î As String = ""
    Public Shared ä As New ArrayList
    Public Shared ó As New ArrayList
    Public Shared az As Boolean = False
    Public Shared bb As Integer = 0
    Public Shared ù As Boolean = False
    Public Shared ú As Integer = 0
    Public Shared ü As Boolean = False
    ''' <summary>
    ''' ù.â replaces this with nine characters picked from it, so the full value exists only until
    ''' that call.
    ''' </summary>
    Public Shared ç As String = "ASyt89e#.!v99i4e'kl3#J6Mi409o0""""/|ieb!#5lo~92s""!.-+."
    Public Shared û As Boolean = False
    Public Shared ÿ As Boolean = False
    Public Shared ô As Boolean = True
    Public Shared âè As Boolean = True
    Public Shared ââ As Boolean = False
    Public Shared âì As Boolean = True
    Public Shared âã As Boolean = False
    Public Shared âý As Boolean = False
    Public Shared âò As Boolean = False
    Public Shared âå As Boolean = False
    ''' <summary>
    ''' Stores the lowercased query and filter in ê and î, the shared fields the search thread
    ''' reads, then starts âç.â on a new thread. When â is true, the thread already in CatalogSearch.SearchThread is
    ''' aborted before the new one starts.
    ''' </summary>
    Public Sub è(ByVal query As String, ByVal filter As String)

        query = query.ToLower
        filter = filter.ToLower

        ê = query
        î = filter

        If â Then

            CatalogSearch.SearchThread.Abort()
            CatalogSearch.SearchThread = New Thread(AddressOf CatalogSearch.RunSearch)
            CatalogSearch.SearchThread.Start()

        Else

            CatalogSearch.SearchThread = New Thread(AddressOf CatalogSearch.RunSearch)
            CatalogSearch.SearchThread.Start()

        End If

    End Sub

    Public Structure ñ
        Public è As String
        Public â As Boolean
    End Structure

    Public Structure ö
        Public è As String
        Public â As Boolean
    End Structure

End Class
