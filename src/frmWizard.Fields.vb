' Holds the wizard form's state fields: first-load flags, saved unit-of-measure strings, integer
' values 0 to 8 and 18, and one delivery date in two formats; the constructor builds the designer
' controls.
Imports System.IO.File
Imports FenbeNix.Net.clsFieldTypes
Imports FenbeNix.ListItem
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Binary
Imports FenbeNix.Net
Imports System.Data.SqlClient
Imports FenbeNix.Net.clsFieldOption

Partial Public Class frmWizard
    Inherits FenbeNix.Net.frmMasterWizardForm

#Region "Field Declarations"

    ''' <summary>
    ''' VB array bounds are upper bounds, so this holds six flags, indexed 0 to 5.
    ''' </summary>
    Private mblnFirstLoad(5) As Boolean

    'UoM Mods
    Private mstrOldUoM(2) As String

    'WinEd Workflow Walk-through 1
    Private mgcReqNo As Integer = 18

    'WinEd Workflow Walk-through 1
    Private mgcInfo As Integer = 0
    Private mgcEssentials As Integer = 1
    Private mgcComments As Integer = 2
    Private mgcSupplier As Integer = 3
    Private mgcItems As Integer = 4
    Private mgcComplete As Integer = 5
    Private mgcTransfer As Integer = 6
    Private mgcTransferComplete As Integer = 7
    Private mgcTask As Integer = 8

    'Promo Prices
    'PROMO_PRICE
    Private strDelyDateShort As String = "30/11/23"
    ''' <summary>
    ''' Holds the same date as the short form, so edit both together.
    ''' </summary>
    Private strDelyDateLong As String = "30 November 2023"

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only when disposing is True and the container exists.
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
