#Region "Imports"

Imports FenbeNix
Imports FenbeNix.Common
Imports FenbeNix.DataMining
Imports FenbeNix.SQL
Imports FenbeNix.Globals
Imports FenbeNix.Presenter
Imports FenbeNix.Net
Imports FenbeNix.Net.Common
Imports FenbeNix.Excel

Imports System.Runtime.CompilerServices

#End Region

''' <summary>
''' --------------------------------------------------------------------------------
''' [ Form definition ]
''' --------------------------------------------------------------------------------
''' Name            :   frmWizard
''' Type			:   Windows Form
''' Category        :   Forms
''' Inherits		:   frmMasterWizardForm
'''--------------------------------------------------------------------------------
''' </summary>
Partial Public Class frmWizard
    Inherits frmMasterWizardForm

End Class
