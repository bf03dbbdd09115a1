''' <summary>
''' Flags of the main bar that have no older name. The other flags the bar reads live in AppState.
''' </summary>
Module modFlags
    ''' <summary>True while the move cross is held; DragForm loops until it is cleared.</summary>
    Public GB_Dragging As Boolean = False
    Public GB_IsMoving As Boolean = False
    ''' <summary>True while the indexer sweeps a drive that has no catalogs yet.</summary>
    Public GB_IsIndexing As Boolean = False
    ''' <summary>Set by frmResults.ClearResults; Collapse uses it up.</summary>
    Public GB_ResetResults As Integer = 0
    ''' <summary>Tray "Audio Preview": the music preview plays only when set.</summary>
    Public GB_AudioPreview As Boolean = True
End Module
