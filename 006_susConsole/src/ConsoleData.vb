''' <summary>
''' The console's shared state: the edit dialog's mode and result, the registration result, and
''' the Control row.
''' </summary>
Module ConsoleData
    ''' <summary>True: frmEdit adds a row. False: it edits ServerData.ListInfoWk.</summary>
    Public EAFlag As Boolean
    ''' <summary>Set True by frmEdit once its row is written.</summary>
    Public EditFlag As Boolean
    ''' <summary>Set True by frmReg once the product is registered.</summary>
    Public Touroku As Boolean
    Public ControlTbl As Control_STR
    Public Structure Control_STR
        Dim FirstAccessDate As Date
        Dim RegFlag As Boolean
        Dim UName As String
        Dim PWD As String
    End Structure
End Module
