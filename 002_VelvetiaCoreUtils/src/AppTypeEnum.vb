''' <summary>
''' The kind of program that hosts the libraries.
''' </summary>
Public Enum AppTypeEnum
  WindowsForms
  AspNetApp
End Enum
