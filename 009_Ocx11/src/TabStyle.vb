' Lists the available tab styles as fixed integer values from zero to seven.
Imports Ocx11.My.Resources
Imports System.Data.OleDb
Imports System.Data.SqlClient


Public Enum TabStyle
    None = 0
    [Default] = 1
    VisualStudio = 2
    Rounded = 3
    Angled = 4
    Chrome = 5
    IE8 = 6
    VS2010 = 7
End Enum
