Namespace CoreFramework
    Public Enum MapRefenceActionType
        ''' <summary>
        ''' The values are implicit from MapActivated at 0, so new actions belong at the end.
        ''' </summary>
        MapActivated 'The Map was selected to be the on currently viewed and updateable
        NewMap
        MapLoaded
        MapDeleted
        MapRenamed
        MapDesignation 'The underlying data for what the MapRefId points to has changed through an action such as Referenced Delete/Saved/etc
    End Enum
End Namespace
