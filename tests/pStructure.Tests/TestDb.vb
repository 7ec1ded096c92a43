Imports System.Reflection
Imports pStructure.nsBDStructure
Imports pStructure.nsBDStructure.nsStructure
Imports Xunit

' The tests share ModgenBD's connection and ModStructure's state, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestDb

    ''' <summary>
    ''' Copies the shipped empty database into a new temporary folder and connects to it with the
    ''' two calls of F_Structure.Connexion.
    ''' </summary>
    Function Connect() As String
        Dim lDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "pStructure" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(lDir)
        Dim lFile As String = IO.Path.Combine(lDir, "bdStructure.mdb")
        IO.File.Copy(IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(TestDb).Assembly.CodeBase).LocalPath), "bdStructure.mdb"), lFile)
        If ModgenBD.clBaseDonne Is Nothing Then ModgenBD.clBaseDonne = New nsFunction.ClassBaseDonne
        ModgenBD.clBaseDonne.ConnectClose()
        Dim lLien As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & lFile & ";User Id=;Password=;"
        Assert.True(ModgenBD.Initialise(lLien))
        ModStructure.Connexion(lLien, Enum_TypeProviderConnexion.Oledb)
        Return lFile
    End Function

    ''' <summary>Ticks the boxes and runs the update button's handler, as a click does.</summary>
    Sub MiseAJour(ByVal pForm As pStructure.F_Structure, ByVal ParamArray pBoxes As Windows.Forms.CheckBox())
        For Each lBox As Windows.Forms.CheckBox In pBoxes
            lBox.Checked = True
        Next
        GetType(pStructure.F_Structure).GetMethod("B_MAJ_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pForm, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>Runs pAction, closing each message box that it shows, and counts the boxes.</summary>
    Function Boxes(ByVal pAction As Action) As Integer
        Dim lCount As Integer
        Dim lTimer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler lTimer.Tick, Sub()
                                    For Each lForm As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToArray()
                                        If lForm.GetType().Name = "MessageBoxForm" Then lForm.Close() : lCount += 1
                                    Next
                                End Sub
        lTimer.Start()
        Try
            pAction()
        Finally
            lTimer.Dispose()
        End Try
        Return lCount
    End Function

    Private mReference As String

    ''' <summary>
    ''' A connected copy of a database holding the reference tables and relationship, built once
    ''' by the structure update, with the TBL_PK rows 1 "Un" and 2 "Deux".
    ''' </summary>
    Function ConnectReference() As String
        If mReference Is Nothing Then
            mReference = Connect()
            ModStructure.Verification()
            ModStructure.Sql_UpdateDataBase(ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Access, EnumStructureModification.TableAdd Or EnumStructureModification.FK_Add, True)
            ModgenBD.clBaseDonne.Execute("Insert Into [TBL_PK]([ID],[Libelle],[Description]) Values (1,'Un','u')")
            ModgenBD.clBaseDonne.Execute("Insert Into [TBL_PK]([ID],[Libelle],[Description]) Values (2,'Deux','d')")
            ModgenBD.clBaseDonne.ConnectClose()
        End If
        Dim lFile As String = Connect()
        ModgenBD.clBaseDonne.ConnectClose()
        IO.File.Copy(mReference, lFile, True)
        ModgenBD.clBaseDonne.ConnectRetry()
        Return lFile
    End Function

    ''' <summary>A connected database holding the reference tables and relationship.</summary>
    Function ConnectWithTables() As pStructure.F_Structure
        Connect()
        Dim lForm As New pStructure.F_Structure()
        lForm.Affiche()
        MiseAJour(lForm, lForm.CheckBox_Table_TableAdd, lForm.CheckBox_FK_FKAdd)
        Return lForm
    End Function

    ''' <summary>The list's rows as "Table.Champs:Changement".</summary>
    Function Rows(ByVal pForm As pStructure.F_Structure) As List(Of String)
        Dim lRows As New List(Of String)
        For Each lItem As Windows.Forms.ListViewItem In pForm.ListView_Modification.Items
            lRows.Add(lItem.Text & "." & lItem.SubItems(1).Text & ":" & lItem.SubItems(2).Text)
        Next
        Return lRows
    End Function

    ''' <summary>The modification of the given kind on a table's column, from the last search.</summary>
    Function Modification(ByVal pKind As EnumStructureModification, ByVal pTable As String, ByVal pColumn As String) As Struct_Modification
        For Each lStru As Struct_Modification In ModStructure.lColModification
            If lStru.StructModifiedType = pKind AndAlso lStru.Table = pTable AndAlso lStru.Column = pColumn Then Return lStru
        Next
        Throw New Xunit.Sdk.XunitException("No " & pKind.ToString() & " for " & pTable & "." & pColumn)
    End Function

End Module
