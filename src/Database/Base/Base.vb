' Enumerations of database trigger events and trigger timing, before or after.
Namespace Database.Base
Public Enum TriggerEvent
    Delete
    Update
    Insert
End Enum
Public Enum TriggerType
    After
    Before
End Enum
End Namespace
