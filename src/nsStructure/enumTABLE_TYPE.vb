' Lists table kinds; Aucun is zero, so an unset enumTABLE_TYPE means no kind.
Imports pStructure.nsBDStructure.nsStructure
Imports System.Windows.Forms

Imports VB = Microsoft.VisualBasic


Namespace nsStructure
#Region "Enum"
    Public Enum enumTABLE_TYPE
        Aucun
        ACCESS_TABLE
        SYSTEM_TABLE
        VIEW
        TABLE
        SYSTEM_VIEW
    End Enum

#End Region 'enum

End Namespace
