Imports pStructure.nsBDStructure
Namespace Global.pStructure
Partial Public Class F_Structure
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Bt_Connexion As System.Windows.Forms.Button
    Friend WithEvents ListView_Modification As System.Windows.Forms.ListView
    Friend WithEvents Bt_Recherche As System.Windows.Forms.Button
    Friend WithEvents B_MAJ As System.Windows.Forms.Button
    Friend WithEvents Bt_Fermer As System.Windows.Forms.Button
    Friend WithEvents GroupBox_Table As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox_Table_TableAdd As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Table_TableDrop As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Colonnes_ColumnAdd As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Colonnes_ColumnDelete As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Colonnes_UpdateType As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Colonnes_UpdateLen As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox_FK_FKAdd As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_FK_FKDelete As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox_Modification As System.Windows.Forms.GroupBox
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Lancer une Recherche")
        Me.Bt_Connexion = New System.Windows.Forms.Button
        Me.ListView_Modification = New System.Windows.Forms.ListView
        Me.Bt_Recherche = New System.Windows.Forms.Button
        Me.B_MAJ = New System.Windows.Forms.Button
        Me.Bt_Fermer = New System.Windows.Forms.Button
        Me.CheckBox_Table_TableAdd = New System.Windows.Forms.CheckBox
        Me.CheckBox_Table_TableDrop = New System.Windows.Forms.CheckBox
        Me.GroupBox_Modification = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.CheckBox_FK_FKDelete = New System.Windows.Forms.CheckBox
        Me.CheckBox_FK_FKAdd = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CheckBox_Colonnes_UpdateLen = New System.Windows.Forms.CheckBox
        Me.CheckBox_Colonnes_UpdateType = New System.Windows.Forms.CheckBox
        Me.CheckBox_Colonnes_ColumnAdd = New System.Windows.Forms.CheckBox
        Me.CheckBox_Colonnes_ColumnDelete = New System.Windows.Forms.CheckBox
        Me.GroupBox_Table = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox_Modification.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox_Table.SuspendLayout()
        Me.SuspendLayout()
        '
        'Bt_Connexion
        '
        Me.Bt_Connexion.Location = New System.Drawing.Point(8, 8)
        Me.Bt_Connexion.Name = "Bt_Connexion"
        Me.Bt_Connexion.TabIndex = 0
        Me.Bt_Connexion.Text = "Connexion"
        '
        'ListView_Modification
        '
        Me.ListView_Modification.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Modification.FullRowSelect = True
        Me.ListView_Modification.GridLines = True
        Me.ListView_Modification.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.ListView_Modification.Location = New System.Drawing.Point(312, 40)
        Me.ListView_Modification.Name = "ListView_Modification"
        Me.ListView_Modification.Size = New System.Drawing.Size(320, 384)
        Me.ListView_Modification.TabIndex = 1
        Me.ListView_Modification.View = System.Windows.Forms.View.Details
        '
        'Bt_Recherche
        '
        Me.Bt_Recherche.Location = New System.Drawing.Point(88, 8)
        Me.Bt_Recherche.Name = "Bt_Recherche"
        Me.Bt_Recherche.Size = New System.Drawing.Size(80, 23)
        Me.Bt_Recherche.TabIndex = 2
        Me.Bt_Recherche.Text = "Recherche"
        '
        'B_MAJ
        '
        Me.B_MAJ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.B_MAJ.Location = New System.Drawing.Point(8, 304)
        Me.B_MAJ.Name = "B_MAJ"
        Me.B_MAJ.Size = New System.Drawing.Size(80, 23)
        Me.B_MAJ.TabIndex = 3
        Me.B_MAJ.Text = "Mise a jour"
        '
        'Bt_Fermer
        '
        Me.Bt_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_Fermer.Location = New System.Drawing.Point(560, 432)
        Me.Bt_Fermer.Name = "Bt_Fermer"
        Me.Bt_Fermer.TabIndex = 4
        Me.Bt_Fermer.Text = "Fermer"
        '
        'CheckBox_Table_TableAdd
        '
        Me.CheckBox_Table_TableAdd.Location = New System.Drawing.Point(8, 16)
        Me.CheckBox_Table_TableAdd.Name = "CheckBox_Table_TableAdd"
        Me.CheckBox_Table_TableAdd.Size = New System.Drawing.Size(200, 24)
        Me.CheckBox_Table_TableAdd.TabIndex = 5
        Me.CheckBox_Table_TableAdd.Text = "Ajouter les tables Manquantes"
        '
        'CheckBox_Table_TableDrop
        '
        Me.CheckBox_Table_TableDrop.Location = New System.Drawing.Point(8, 40)
        Me.CheckBox_Table_TableDrop.Name = "CheckBox_Table_TableDrop"
        Me.CheckBox_Table_TableDrop.Size = New System.Drawing.Size(200, 24)
        Me.CheckBox_Table_TableDrop.TabIndex = 6
        Me.CheckBox_Table_TableDrop.Text = "Supprimer les Tables ajoutées"
        '
        'GroupBox_Modification
        '
        Me.GroupBox_Modification.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_Modification.Controls.Add(Me.Label2)
        Me.GroupBox_Modification.Controls.Add(Me.GroupBox3)
        Me.GroupBox_Modification.Controls.Add(Me.GroupBox2)
        Me.GroupBox_Modification.Controls.Add(Me.GroupBox_Table)
        Me.GroupBox_Modification.Controls.Add(Me.B_MAJ)
        Me.GroupBox_Modification.Location = New System.Drawing.Point(0, 40)
        Me.GroupBox_Modification.Name = "GroupBox_Modification"
        Me.GroupBox_Modification.Size = New System.Drawing.Size(304, 384)
        Me.GroupBox_Modification.TabIndex = 7
        Me.GroupBox_Modification.TabStop = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(96, 304)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(184, 72)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "La mise a jour ne ce fera que sur les éléments séléctionnés si dessu. Même si la " & _
            "fonction de recherche a trouvée des modifications d'index, de cléf primaire ..."
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CheckBox_FK_FKDelete)
        Me.GroupBox3.Controls.Add(Me.CheckBox_FK_FKAdd)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 224)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(288, 72)
        Me.GroupBox3.TabIndex = 11
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Cléf Etrangère"
        '
        'CheckBox_FK_FKDelete
        '
        Me.CheckBox_FK_FKDelete.Location = New System.Drawing.Point(8, 38)
        Me.CheckBox_FK_FKDelete.Name = "CheckBox_FK_FKDelete"
        Me.CheckBox_FK_FKDelete.Size = New System.Drawing.Size(272, 24)
        Me.CheckBox_FK_FKDelete.TabIndex = 9
        Me.CheckBox_FK_FKDelete.Text = "Supprimé les cléf étrangère ajoutés"
        '
        'CheckBox_FK_FKAdd
        '
        Me.CheckBox_FK_FKAdd.Location = New System.Drawing.Point(8, 16)
        Me.CheckBox_FK_FKAdd.Name = "CheckBox_FK_FKAdd"
        Me.CheckBox_FK_FKAdd.Size = New System.Drawing.Size(272, 24)
        Me.CheckBox_FK_FKAdd.TabIndex = 8
        Me.CheckBox_FK_FKAdd.Text = "Ajouter les cléf étrangère Manquantes"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox_Colonnes_UpdateLen)
        Me.GroupBox2.Controls.Add(Me.CheckBox_Colonnes_UpdateType)
        Me.GroupBox2.Controls.Add(Me.CheckBox_Colonnes_ColumnAdd)
        Me.GroupBox2.Controls.Add(Me.CheckBox_Colonnes_ColumnDelete)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 96)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 120)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Champs"
        '
        'CheckBox_Colonnes_UpdateLen
        '
        Me.CheckBox_Colonnes_UpdateLen.Location = New System.Drawing.Point(8, 88)
        Me.CheckBox_Colonnes_UpdateLen.Name = "CheckBox_Colonnes_UpdateLen"
        Me.CheckBox_Colonnes_UpdateLen.Size = New System.Drawing.Size(272, 24)
        Me.CheckBox_Colonnes_UpdateLen.TabIndex = 10
        Me.CheckBox_Colonnes_UpdateLen.Text = "Metres à jour les différences de longueur"
        '
        'CheckBox_Colonnes_UpdateType
        '
        Me.CheckBox_Colonnes_UpdateType.Location = New System.Drawing.Point(8, 64)
        Me.CheckBox_Colonnes_UpdateType.Name = "CheckBox_Colonnes_UpdateType"
        Me.CheckBox_Colonnes_UpdateType.Size = New System.Drawing.Size(272, 24)
        Me.CheckBox_Colonnes_UpdateType.TabIndex = 9
        Me.CheckBox_Colonnes_UpdateType.Text = "Metres a jour les différence de Type"
        '
        'CheckBox_Colonnes_ColumnAdd
        '
        Me.CheckBox_Colonnes_ColumnAdd.Location = New System.Drawing.Point(8, 16)
        Me.CheckBox_Colonnes_ColumnAdd.Name = "CheckBox_Colonnes_ColumnAdd"
        Me.CheckBox_Colonnes_ColumnAdd.Size = New System.Drawing.Size(272, 24)
        Me.CheckBox_Colonnes_ColumnAdd.TabIndex = 7
        Me.CheckBox_Colonnes_ColumnAdd.Text = "Ajouter les colonnes Manquantes"
        '
        'CheckBox_Colonnes_ColumnDelete
        '
        Me.CheckBox_Colonnes_ColumnDelete.Location = New System.Drawing.Point(8, 40)
        Me.CheckBox_Colonnes_ColumnDelete.Name = "CheckBox_Colonnes_ColumnDelete"
        Me.CheckBox_Colonnes_ColumnDelete.Size = New System.Drawing.Size(272, 24)
        Me.CheckBox_Colonnes_ColumnDelete.TabIndex = 8
        Me.CheckBox_Colonnes_ColumnDelete.Text = "Supprimer les Colonnes ajoutés"
        '
        'GroupBox_Table
        '
        Me.GroupBox_Table.Controls.Add(Me.CheckBox_Table_TableDrop)
        Me.GroupBox_Table.Controls.Add(Me.CheckBox_Table_TableAdd)
        Me.GroupBox_Table.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox_Table.Name = "GroupBox_Table"
        Me.GroupBox_Table.Size = New System.Drawing.Size(288, 72)
        Me.GroupBox_Table.TabIndex = 9
        Me.GroupBox_Table.TabStop = False
        Me.GroupBox_Table.Text = "Tables"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(176, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(456, 16)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "La recherche vas retrouver aussi les modificaion d'index, de contrainte, de clef " & _
            "primaire ..."
        '
        'F_Structure
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(640, 461)
        Me.Controls.Add(Me.GroupBox_Modification)
        Me.Controls.Add(Me.Bt_Fermer)
        Me.Controls.Add(Me.ListView_Modification)
        Me.Controls.Add(Me.Bt_Connexion)
        Me.Controls.Add(Me.Bt_Recherche)
        Me.Controls.Add(Me.Label1)
        Me.MinimumSize = New System.Drawing.Size(648, 488)
        Me.Name = "F_Structure"
        Me.Text = "Gestion de Structure"
        Me.GroupBox_Modification.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox_Table.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
