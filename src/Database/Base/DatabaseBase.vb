' Two enums naming when a database trigger fires and which event fires it.
Namespace Database.Base
    Public Enum TriggerType
        After
        Before
    End Enum

    Public Enum TriggerEvent
        Delete
        Update
        Insert
    End Enum

End Namespace
