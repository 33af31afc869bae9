Partial Class Accueil
    Inherits System.Windows.Forms.Form

    Friend WithEvents MsQuitter As System.Windows.Forms.MenuStrip
    Friend WithEvents FichierToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NouveauToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EnregistrerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents toolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ImprimerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AideToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ÀproposdeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ExporterVersExcelToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MiseÀJourToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MonnaieDBDataSet As Welvivia.MonnaieDBDataSet
    Friend WithEvents MonnaieBindingSource As BindingSource
    Friend WithEvents MonnaieTableAdapter As MonnaieDBDataSetTableAdapters.MonnaieTableAdapter
    Friend WithEvents MonnaieBindingNavigator As BindingNavigator
    Friend WithEvents BindingNavigatorCountItem As ToolStripLabel
    Friend WithEvents BindingNavigatorDeleteItem As ToolStripButton
    Friend WithEvents BindingNavigatorMoveFirstItem As ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem As ToolStripButton
    Friend WithEvents BindingNavigatorSeparator As ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator1 As ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveNextItem As ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem As ToolStripButton
    Friend WithEvents BindingNavigatorSeparator2 As ToolStripSeparator
    Friend WithEvents MonnaieBindingNavigatorSaveItem As ToolStripButton
    Friend WithEvents IDTextBox As TextBox
    Friend WithEvents PaysComboBox As ComboBox
    Friend WithEvents DevisesComboBox As ComboBox
    Friend WithEvents MatièreComboBox As ComboBox
    Friend WithEvents CouleurComboBox As ComboBox
    Friend WithEvents NotesTextBox As TextBox
    Friend WithEvents MonnaieDataGridView As DataGridView
    Friend WithEvents PaysBindingSource As BindingSource
    Friend WithEvents PaysTableAdapter As MonnaieDBDataSetTableAdapters.PaysTableAdapter
    Friend WithEvents DevisesBindingSource As BindingSource
    Friend WithEvents DevisesTableAdapter As MonnaieDBDataSetTableAdapters.DevisesTableAdapter
    Friend WithEvents DevisesBindingSource1 As BindingSource
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents MatièreBindingSource As BindingSource
    Friend WithEvents MatièreTableAdapter As MonnaieDBDataSetTableAdapters.MatièreTableAdapter
    Friend WithEvents CouleurBindingSource As BindingSource
End Class
