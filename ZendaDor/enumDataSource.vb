''' <summary>
''' Three-way data source choice: Both, Victim, or Interferer.
''' </summary>
Public Enum enumDataSource As Byte
    Both
    Victim
    Interferer
End Enum
