' Declares the form's Boolean flags, its -1-based indices and a startup timer, and builds the form
' by calling InitializeComponent. Dispose releases the component container before the base form.
#Region " Imports "

Imports System
Imports System.Drawing
Imports System.Media
Imports System.Threading
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.ComponentModel
Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Security.Permissions
Imports System.Runtime.InteropServices

#End Region

Partial Public Class FPEditor
  Inherits System.Windows.Forms.Form

#Region " Private Declarations "

    ''' <summary>
    ''' Dispose releases this container, and it may be Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Private bBaseDataChanged As Boolean = False
    Private bBaseFieldsEnabled As Boolean = False
    Private bConsolidate As Boolean = False
    Private bAskConDupTitles As Boolean = False
    Private bConDupTitles As Boolean = False
    Private bCurrentFPWeekRepeat As Boolean = False
    Private bCurrentLGChanged As Boolean = False
    Private bDisableACSave As Boolean = True
    Private bLegFieldsEnabled As Boolean = False
    Private bParsingLeg As Boolean = False
    Private bUserRegNo As Boolean = True
    ''' <summary>
    ''' Each of these four indices starts at -1, below any zero-based list index.
    ''' </summary>
    Private iMouseOverItem_FP As Integer = -1
    Private iMouseOverItem_AC As Integer = -1
    Private iMouseOverItem_AP As Integer = -1
    Private iMouseOverItem_LG As Integer = -1
    ''' <summary>
    ''' The timer is created by the field initializer, before the constructor body runs.
    ''' </summary>
    Private tmrStartUp As New System.Windows.Forms.Timer()

#End Region

  Public Sub New()
    InitializeComponent()
  End Sub

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      ' AndAlso short-circuits, so Dispose is never called on a Nothing container.
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      ' This sits in Finally, so the base form is disposed even if components.Dispose throws.
      MyBase.Dispose(disposing)
    End Try
  End Sub

End Class
