Imports System
Imports System.Math
Imports System.Threading

Imports Microsoft.VisualBasic
Imports Microsoft.WindowsCE.Forms


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each field is declared WithEvents, so any part of the MainForm partial class can attach
    ''' handlers to it with Handles clauses, and assigning a new control to the field moves those
    ''' handlers to it.
    ''' </summary>
    Private WithEvents LabelAuto As System.Windows.Forms.Label
    Private WithEvents LabelMCJ As System.Windows.Forms.Label
    Private WithEvents labelRange As System.Windows.Forms.Label
    Private WithEvents LabelTerm As System.Windows.Forms.Label
    ''' <summary>
    ''' This is the only Panel among these fields, so it can hold other controls, unlike the labels
    ''' around it.
    ''' </summary>
    Private WithEvents PanelSaver As System.Windows.Forms.Panel
    Private WithEvents Label27 As System.Windows.Forms.Label
    Private WithEvents LabelRemoteStatus As System.Windows.Forms.Label
    Private WithEvents LabelLOI As System.Windows.Forms.Label
    Private WithEvents LabelNull As System.Windows.Forms.Label
    Private WithEvents LabelIntTemp As System.Windows.Forms.Label
    Private WithEvents lblGPIBAddr As System.Windows.Forms.Label
End Class
