' Declares the controls and private state of a goods editing form, built on NomenclaturesEditForm,
' with three tab pages and labelled text boxes and combo boxes that handlers can bind to through
' WithEvents.
Imports Telbebex.SetupConfiguration
Imports Telbebex.CommonControls
Imports Telbebex.CommonLibrary
Imports Telbebex.Controls
Imports Dictionary
Namespace Nomenclatures
Partial Public Class GoodsEditForm
    Inherits NomenclaturesEditForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, methods can handle their events with Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents tbpBasic As System.Windows.Forms.TabPage
    Friend WithEvents tbpAdditional As System.Windows.Forms.TabPage
    Friend WithEvents tbpPrices As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Catalog and barcode entries each have three numbered text boxes, while only one label is
    ''' declared for each group.
    ''' </summary>
    Friend WithEvents tbCatalog3 As Telbebex.Controls.MITextBox
    Friend WithEvents tbCatalog2 As Telbebex.Controls.MITextBox
    Friend WithEvents tbBarcode3 As Telbebex.Controls.MITextBox
    Friend WithEvents tbBarcode2 As Telbebex.Controls.MITextBox
    Friend WithEvents lblDescription As Telbebex.Controls.MILabel
    Friend WithEvents lblCatalog As Telbebex.Controls.MILabel
    Friend WithEvents lblBarcode As Telbebex.Controls.MILabel
    Friend WithEvents lblName As Telbebex.Controls.MILabel
    Friend WithEvents lblCode As Telbebex.Controls.MILabel
    Friend WithEvents tbDescription As Telbebex.Controls.MITextBox
    Friend WithEvents tbCatalog1 As Telbebex.Controls.MITextBox
    Friend WithEvents tbBarcode1 As Telbebex.Controls.MITextBox
    Friend WithEvents tbName As Telbebex.Controls.MITextBox
    Friend WithEvents tbCode As Telbebex.Controls.MITextBox
    Friend WithEvents lblNominalQtty As Telbebex.Controls.MILabel
    Friend WithEvents lblMinQtty As Telbebex.Controls.MILabel
    Friend WithEvents lblMeasure1 As Telbebex.Controls.MILabel
    Friend WithEvents lblGoodType As Telbebex.Controls.MILabel
    Friend WithEvents lblRatio As Telbebex.Controls.MILabel
    Friend WithEvents lblMeasure2 As Telbebex.Controls.MILabel
    ''' <summary>
    ''' The two measure combo boxes come with matching labels lblMeasure1 and lblMeasure2, next to a
    ''' ratio text box and its label.
    ''' </summary>
    Friend WithEvents cbMeasure1 As Telbebex.Controls.MIComboBox
    Friend WithEvents cbMeasure2 As Telbebex.Controls.MIComboBox
    Friend WithEvents tbRatio As Telbebex.Controls.MITextBox
    Friend WithEvents tbNominalQtty As Telbebex.Controls.MITextBox
    Friend WithEvents tbMinQtty As Telbebex.Controls.MITextBox
    Friend WithEvents tbLinkedGood As Telbebex.Controls.MITextBox
    Friend WithEvents lblLinkedItem As Telbebex.Controls.MILabel

#Region "Fields"
    ''' <summary>
    ''' These object fields, like client below, stay Nothing until they are assigned.
    ''' </summary>
    Private m_Good As Goods
    Private m_Groups As Groups
    Private client As Telbebex.Common.ClubTelbebexClient
    ''' <summary>
    ''' By the language defaults, isLoaded starts False and selectedGroupID starts at 0.
    ''' </summary>
    Private isLoaded As Boolean
    ''' <summary>
    ''' The four code bounds are Nullable(Of Long), so a missing value stays separate from a real 0.
    ''' They form a max/min pair and a group max/min pair.
    ''' </summary>
    Private maxFreeCode As System.Nullable(Of Long)
    Private minFreeCode As System.Nullable(Of Long)
    Private maxGroupFreeCode As System.Nullable(Of Long)
    Private minGroupFreeCode As System.Nullable(Of Long)
    Private selectedGroupID As Integer
#End Region

End Class
End Namespace
