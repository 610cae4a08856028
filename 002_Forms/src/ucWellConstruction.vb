' Relays mouse-downs from any child control placed on Panel1 as one ControlClick event, and
' suppresses combo drop-downs when the touch UI option is on.
Option Explicit On

Imports SyreRa.EDP
Imports SyreRa.EDGE.Extra
Imports SyreRa.EDGE.BaseForms
Imports SyreRa.EDGE.GenericForms

Public Class ucWellConstruction


#Region "New Events"


    Public Event ControlClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

#End Region 'New Events

#Region "Class Methods"

    ''' <summary>
    ''' Wiring happens only as controls are added to Panel1, so controls placed elsewhere never
    ''' raise ControlClick.
    ''' </summary>
    Private Sub Panel1_ControlAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Panel1.ControlAdded
        AddHandler e.Control.MouseDown, AddressOf Handler_Control_MouseDown
        If (TypeOf e.Control Is Infragistics.Win.UltraWinEditors.UltraComboEditor) Then
            AddHandler DirectCast(e.Control, Infragistics.Win.UltraWinEditors.UltraComboEditor).BeforeDropDown, AddressOf Handler_Control_BeforeDropDown
        End If
    End Sub

    Private Sub Handler_Control_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The original child control is passed as sender, so listeners can tell which control was
        ' pressed.
        RaiseEvent ControlClick(sender, e)
    End Sub

    Private Sub Handler_Control_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Cancelling here stops the list from opening whenever TouchUI is set.
        If (SyreRa.EDGE.OptionsAppearance.GetInstance().TouchUI) Then
            e.Cancel = True
        End If
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Callers should add their child controls to this panel so they get the event wiring.
    ''' </summary>
    Public ReadOnly Property BaseControl() As Control
        Get
            Return Panel1
        End Get
    End Property

#End Region

End Class
