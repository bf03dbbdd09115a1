Imports System.Threading

Public Class AppState

    Public Shared ã As Integer
    Public Shared ý As Integer
    Public Shared ò As Integer
    Public Shared å As Integer
    Public Shared æ As Integer
    Public Shared é As Integer
    Public Shared MainForm As Form1
    Public Shared ï As System.Collections.ArrayList

    Public Shared ay As Boolean = False
    Public Shared IsSearching As Boolean = False
    Public Shared ì As Boolean = False
    Public Shared StopRequested As Boolean = False
    Public Shared Mode As Byte = 0
    Public Shared QueryText As String = ""
    Public Shared FilterText As String = ""
    Public Shared QueryTokens As New ArrayList
    Public Shared FilterTokens As New ArrayList
    Public Shared az As Boolean = False
    Public Shared bb As Integer = 0
    Public Shared IsUpdatingCatalogs As Boolean = False
    Public Shared ú As Integer = 0
    Public Shared ShowPreview As Boolean = False
    ''' <summary>
    ''' SearchData.â replaces this with nine characters picked from it, so the full value exists only until
    ''' that call.
    ''' </summary>
    Public Shared ç As String = "ASyt89e#.!v99i4e'kl3#J6Mi409o0""""/|ieb!#5lo~92s""!.-+."
    Public Shared û As Boolean = False
    Public Shared ÿ As Boolean = False
    Public Shared VideoPreview As Boolean = True
    Public Shared âè As Boolean = True
    Public Shared HasUpdates As Boolean = False
    Public Shared IsRunning As Boolean = True
    Public Shared RowLoopRunning As Boolean = False
    Public Shared IsSuspended As Boolean = False
    Public Shared IndexerPaused As Boolean = False
    Public Shared âå As Boolean = False
    ''' <summary>
    ''' Stores the lowercased query and filter in QueryText and FilterText, the shared fields the search thread
    ''' reads, then starts CatalogSearch.RunSearch on a new thread. When IsSearching is true, the thread already in CatalogSearch.SearchThread is
    ''' aborted before the new one starts.
    ''' </summary>
    Public Sub BeginSearch(ByVal query As String, ByVal filter As String)

        query = query.ToLower
        filter = filter.ToLower

        QueryText = query
        FilterText = filter

        If IsSearching Then

            CatalogSearch.SearchThread.Abort()
            CatalogSearch.SearchThread = New Thread(AddressOf CatalogSearch.RunSearch)
            CatalogSearch.SearchThread.Start()

        Else

            CatalogSearch.SearchThread = New Thread(AddressOf CatalogSearch.RunSearch)
            CatalogSearch.SearchThread.Start()

        End If

    End Sub

    Public Structure SearchToken
        Public Text As String
        Public â As Boolean
    End Structure

    Public Structure ö
        Public è As String
        Public â As Boolean
    End Structure

End Class
