' Declares the designer half of a partial wizard page UserControl: a count combo box and label in
' a top panel, and a tab control with four numbered tabs whose combo boxes, check boxes, text
' boxes and labels repeat with suffixes 1 to 4. Subnet, VLAN and private VLAN label and combo
' pairs also repeat per suffix, alongside four table layout panels. The class also holds private
' page state, including a sorted list of adapter options and a wizard dialog reference. Its
' Dispose override releases the designer component container before the base control is disposed.
Option Strict On
Imports System.Management.Automation
Imports C1.Win.C1FlexGrid
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCCommonLib.Services
Imports prileno.vCCCommonLib.Utility
Imports prileno.vDeploy.PowerShell
Imports prileno.vVE.Logic
Imports prileno.vWinCommonLib
Imports prileno.vVE.Business_Objects

Namespace Controls.WizardControls

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Public Class NetworkPage
        Inherits System.Windows.Forms.UserControl
        Implements IWizardUserControl, IWizardUserControlActivated, IVECreateWizardPage, IVECreateViaCloneWizardPage

#Region " Fields "

#Region " Controls "

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer
        ''' <summary>
        ''' Each control field is declared Friend WithEvents, so methods can bind to it through
        ''' Handles clauses, and assigning a new control to the field moves those handlers to the
        ''' new instance.
        ''' </summary>
        Friend WithEvents panTop As System.Windows.Forms.Panel
        ''' <summary>
        ''' Paired with lblNicCount. Unlike the tab-level controls, it carries no numeric suffix, so
        ''' it is the single page-wide setting above the numbered tabs.
        ''' </summary>
        Friend WithEvents cboNicCount As System.Windows.Forms.ComboBox
        Friend WithEvents lblNicCount As System.Windows.Forms.Label
        ''' <summary>
        ''' Holds four tab pages, tbNIC1 through tbNIC4. Controls that share a digit suffix, such as
        ''' cboAdapter2, chkConnect2 and txtMacAddress2, form one matching set, so changes to one
        ''' set usually need the same change to the other three.
        ''' </summary>
        Friend WithEvents tctNICs As System.Windows.Forms.TabControl
        Friend WithEvents tbNIC1 As System.Windows.Forms.TabPage
        Friend WithEvents tbNIC2 As System.Windows.Forms.TabPage
        Friend WithEvents tbNIC3 As System.Windows.Forms.TabPage
        Friend WithEvents tbNIC4 As System.Windows.Forms.TabPage
        Friend WithEvents cboAdapter1 As System.Windows.Forms.ComboBox
        Friend WithEvents lblAdapter1 As System.Windows.Forms.Label
        Friend WithEvents lblNic1 As System.Windows.Forms.Label
        ''' <summary>
        ''' Each text box is declared next to a check box of the same suffix (chkMACAddress2 here),
        ''' so edits to one should be checked against its partner.
        ''' </summary>
        Friend WithEvents txtMacAddress2 As System.Windows.Forms.TextBox
        Friend WithEvents lblMAC2 As System.Windows.Forms.Label
        Friend WithEvents chkMACAddress2 As System.Windows.Forms.CheckBox
        Friend WithEvents chkWoL2 As System.Windows.Forms.CheckBox
        Friend WithEvents chkConnect2 As System.Windows.Forms.CheckBox
        Friend WithEvents cboAdapter2 As System.Windows.Forms.ComboBox
        Friend WithEvents lblAdapter2 As System.Windows.Forms.Label
        Friend WithEvents cboNetwork2 As System.Windows.Forms.ComboBox
        Friend WithEvents lblNic2 As System.Windows.Forms.Label
        Friend WithEvents txtMacAddress3 As System.Windows.Forms.TextBox
        Friend WithEvents lblMAC3 As System.Windows.Forms.Label
        Friend WithEvents chkMACAddress3 As System.Windows.Forms.CheckBox
        Friend WithEvents chkWoL3 As System.Windows.Forms.CheckBox
        Friend WithEvents chkConnect3 As System.Windows.Forms.CheckBox
        Friend WithEvents cboAdapter3 As System.Windows.Forms.ComboBox
        Friend WithEvents lblAdapter3 As System.Windows.Forms.Label
        Friend WithEvents cboNetwork3 As System.Windows.Forms.ComboBox
        Friend WithEvents lblNic3 As System.Windows.Forms.Label
        Friend WithEvents txtMacAddress4 As System.Windows.Forms.TextBox
        Friend WithEvents lblMAC4 As System.Windows.Forms.Label
        Friend WithEvents chkMACAddress4 As System.Windows.Forms.CheckBox
        Friend WithEvents chkWoL4 As System.Windows.Forms.CheckBox
        Friend WithEvents chkConnect4 As System.Windows.Forms.CheckBox
        Friend WithEvents cboAdapter4 As System.Windows.Forms.ComboBox
        Friend WithEvents lblAdapter4 As System.Windows.Forms.Label
        Friend WithEvents cboNetwork4 As System.Windows.Forms.ComboBox
        Friend WithEvents lblNic4 As System.Windows.Forms.Label
        ''' <summary>
        ''' Subnet, VLAN and private VLAN labels and combo boxes exist for all four suffixes; set 1
        ''' is declared beside tablePanNetwork1.
        ''' </summary>
        Friend WithEvents lblSubnet1 As System.Windows.Forms.Label
        Friend WithEvents lblVLanId1 As System.Windows.Forms.Label
        Friend WithEvents lblPrivateVLanId1 As System.Windows.Forms.Label
        Friend WithEvents cboVLanId1 As System.Windows.Forms.ComboBox
        Friend WithEvents cboPrivateVLanId1 As System.Windows.Forms.ComboBox
        Friend WithEvents tablePanNetwork1 As System.Windows.Forms.TableLayoutPanel
        Friend WithEvents lblMAC1 As System.Windows.Forms.Label
        Friend WithEvents chkConnect1 As System.Windows.Forms.CheckBox
        Friend WithEvents chkWoL1 As System.Windows.Forms.CheckBox
        Friend WithEvents chkMACAddress1 As System.Windows.Forms.CheckBox
        Friend WithEvents txtMacAddress1 As System.Windows.Forms.TextBox
        Friend WithEvents cboNetwork1 As System.Windows.Forms.ComboBox
        Friend WithEvents cboSubnet1 As System.Windows.Forms.ComboBox
        Friend WithEvents tablePanNetwork2 As System.Windows.Forms.TableLayoutPanel
        Friend WithEvents lblSubnet2 As System.Windows.Forms.Label
        Friend WithEvents lblVLanId2 As System.Windows.Forms.Label
        Friend WithEvents lblPrivateVLanId2 As System.Windows.Forms.Label
        Friend WithEvents cboSubnet2 As System.Windows.Forms.ComboBox
        Friend WithEvents cboVLanId2 As System.Windows.Forms.ComboBox
        Friend WithEvents cboPrivateVLanId2 As System.Windows.Forms.ComboBox
        ''' <summary>
        ''' The last two layout panels use default designer names rather than the tablePanNetwork
        ''' pattern, so searching by that prefix finds only two of the four.
        ''' </summary>
        Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
        Friend WithEvents lblSubnet3 As System.Windows.Forms.Label
        Friend WithEvents lblVLanId3 As System.Windows.Forms.Label
        Friend WithEvents lblPrivateVLanId3 As System.Windows.Forms.Label
        Friend WithEvents cboSubnet3 As System.Windows.Forms.ComboBox
        Friend WithEvents cboVLanId3 As System.Windows.Forms.ComboBox
        Friend WithEvents cboPrivateVLanId3 As System.Windows.Forms.ComboBox
        Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
        Friend WithEvents lblSubnet4 As System.Windows.Forms.Label
        Friend WithEvents lblVLanId4 As System.Windows.Forms.Label
        Friend WithEvents lblPrivateVLanId4 As System.Windows.Forms.Label
        Friend WithEvents cboSubnet4 As System.Windows.Forms.ComboBox
        Friend WithEvents cboVLanId4 As System.Windows.Forms.ComboBox
        Friend WithEvents cboPrivateVLanId4 As System.Windows.Forms.ComboBox

#End Region

#Region " Private "

        ''' <summary>
        ''' Typed as the framework ResourceManager, which looks up localized strings by name at run
        ''' time.
        ''' </summary>
        Private m_Strings As Resources.ResourceManager
        Private m_objLocation As LocationPage

        ''' <summary>
        ''' Boolean page flags, all False until assigned because Boolean fields default to False.
        ''' </summary>
        Private m_bVisible As Boolean
        Private m_bCustom As Boolean
        Private m_IsCreate As Boolean
        Private m_bCloneTempPage As Boolean
        ''' <summary>
        ''' Defaults to 0 and the three strings below default to Nothing until assigned.
        ''' </summary>
        Private m_intIndex As Integer
        Private m_strHeader As String
        Private m_strTitle As String
        Private m_strKey As String
        ''' <summary>
        ''' Fully qualified although prileno.vCCCommonLib.Dialogs is already imported, so the
        ''' shorter name DialogWizardTemplate would resolve to the same type.
        ''' </summary>
        Private m_WizardForm As prileno.vCCCommonLib.Dialogs.DialogWizardTemplate

        ''' <summary>
        ''' SortedList keeps entries ordered by their Integer key, so enumeration runs in ascending
        ''' key order; Add throws on a duplicate key, while assigning through the indexer replaces
        ''' the existing entry.
        ''' </summary>
        Private m_SourceMachineNetworks As SortedList(Of Integer, NetworkAdapterOptions)
        Private m_NetworkNotConnectedDisplayName As String

#End Region

#End Region

#Region "Dispose Method"

        'UserControl overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Try/Finally makes MyBase.Dispose run even if disposing the component container
            ' throws.
            Try
                ' disposing is False when the call comes from the finalizer; other managed objects
                ' must not be touched then, so the container is released only on an explicit
                ' Dispose call, and only if the designer created one.
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                ' Lets the base UserControl release its child controls and window handle after
                ' this class's own cleanup.
                MyBase.Dispose(disposing)
            End Try
        End Sub

#End Region
    End Class
End Namespace
