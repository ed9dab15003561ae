''' <summary>How a mobile app synchronizes its rows with the server; Sync unless the app says otherwise.</summary>
Public Enum eSysSetsOfflineType
    Sync
End Enum
