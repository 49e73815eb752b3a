' A property grid for a DocObject: LoadProperties saves the expansion state of the object leaving
' the grid, asks the new object to add its own rows, and then re-expands root rows from that
' object's saved list. Expansion state is a list of title and expanded pairs, one per root-level
' row, built by SaveGridExpansionInfo and applied by ApplyGridExpansionInfo. While a load runs, a
' flag stops OnPropertyExpanded from saving the half-built grid. When a value changes, the
' property's Tag decides which of the document or exercise-set events is raised, and the up/down
' buttons of two spacing properties are given their own step sizes.
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Properties.Grid
Imports ZallaLor.MathResourceStudio.EventArgs
Imports ZallaLor.MathResourceStudio.MyCollections
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' A customized, extended version of the VisualHint PropertyGrid with
''' various eventing, communication and state handling with the overall app  
''' </summary>
Public Class MyElementPropertyGrid
  Inherits VisualHint.SmartPropertyGrid.PropertyGrid

  Private _currentObject As DocObject 'The one passed to the grid for property editing
  ''' <summary>
  ''' True for the whole of a load, so expansions made by Clear, GetProperties and
  ''' ApplyGridExpansionInfo are not recorded as user changes by OnPropertyExpanded.
  ''' </summary>
  Private m_blockOnExpandedEvent As Boolean
  ''' <summary>
  ''' The expansion list last applied or saved; OnPropertyExpanded refreshes it, and
  ''' LoadPropertiesPostUndoRedo applies it again.
  ''' </summary>
  Private _currentExpansionInfo As TCollection(Of PropertyExpansionInfoItem)

  Public Property CurrentObject() As DocObject
    Get
      Return _currentObject
    End Get
    Set(ByVal Value As DocObject)
      _currentObject = Value
    End Set
  End Property

  Public ReadOnly Property CurrentExpansionInfo() As TCollection(Of PropertyExpansionInfoItem)
    Get
      Return _currentExpansionInfo
    End Get
  End Property
#Region " Events "

  ''' <summary>
  ''' The Do methods below each raise their event with fresh, empty MyEventArgs; OnPropertyChanged
  ''' calls them according to the changed property's Tag.
  ''' </summary>
  Public Event OnDocumentRefresh As EventHandler(Of MyEventArgs)
  Public Sub DoDocumentRefresh()
    RaiseEvent OnDocumentRefresh(Me, New MyEventArgs)
  End Sub

  Public Event OnExerciseSetGenerate As EventHandler(Of MyEventArgs)
  Public Sub DoExerciseSetGenerate()
    RaiseEvent OnExerciseSetGenerate(Me, New MyEventArgs)
  End Sub

  Public Event OnExerciseSetUpdate As EventHandler(Of MyEventArgs)
  Public Sub DoExerciseSetUpdate()
    RaiseEvent OnExerciseSetUpdate(Me, New MyEventArgs)
  End Sub

  Public Event OnExerciseSetUpdateSecondary As EventHandler(Of MyEventArgs)
  Public Sub DoExerciseSetUpdateSecondary()
    RaiseEvent OnExerciseSetUpdateSecondary(Me, New MyEventArgs)
  End Sub

#End Region 'Events

#Region " Base Control Construction / Destruction "

  Public Sub New()
    '---setup default PropertyGrid appearance---
    Me.Dock = DockStyle.Fill

    '--- show nodes only when needed ---
    Me.LazyLoading = False
    ' Requests Verdana 8 pt through Utilities.GetSafeInterfaceFont rather than building the font
    ' directly.
    Me.Font = Utilities.GetSafeInterfaceFont("Verdana", 8.0!, System.Drawing.FontStyle.Regular)
    '--- Style property grid with space inside grid item(s) ---
    Me.PropertyVerticalMargin = 8
    Me.HighlightedTextColor = Color.White

    '--- Style colors to standard white background ---
    Me.GridBackColor = Color.White
    Me.GridForeColor = Color.Black
    Me.GridColor = SystemColors.Control
    Me.SelectedBackColor = Color.LightSteelBlue
    Me.SelectedNotFocusedBackColor = Color.Gainsboro

    '--- Ignore an invalid value and restore the previous one ---
    Me.ValueNotValidBehaviorMode = VisualHint.SmartPropertyGrid.PropertyGrid.ValueNotValidBehaviorModes.IgnoreAndRestore

    '--- Show the description panel of properties ---
    Me.CommentsVisibility = True
    Me.CommentsHeight = 110

    '--- Show property tooltips inside the grid for columns when they are truncated "..." ---
    Me.ToolTipMode = VisualHint.SmartPropertyGrid.PropertyGrid.ToolTipModes.InPlaceAndColumns

  End Sub

#End Region 'Base Control Construction / Destruction

#Region " Non-base control methods "

  ''' <summary>
  ''' A Nothing docObject saves the state of the object on screen, then empties and repaints the
  ''' grid. Otherwise the grid is cleared, rebuilt by docObject.GetProperties, and given docObject's
  ''' saved expansion state, with layout suspended during the rebuild.
  ''' </summary>
  Public Sub LoadProperties(ByVal docObject As DocObject)
    m_blockOnExpandedEvent = True

    If docObject Is Nothing Then
      If Not CurrentObject Is Nothing Then
        CurrentObject.AddPropertyExpansionInfo(SaveGridExpansionInfo())
      End If

      CurrentObject = Nothing
      Me.Clear()
      Me.Refresh()
      Exit Sub
    End If

    ' Saving before CurrentObject is reassigned makes the state belong to the object that was on
    ' screen. With no previous object, the incoming one keeps its own saved state; one that has
    ' none gets the grid's state.
    If Not CurrentObject Is Nothing Then
      CurrentObject.AddPropertyExpansionInfo(SaveGridExpansionInfo())
      CurrentObject = docObject
    Else
      CurrentObject = docObject
      If CurrentObject.PropertyExpansionInfo Is Nothing Then CurrentObject.AddPropertyExpansionInfo(SaveGridExpansionInfo())
    End If
    Me.SuspendLayout()

    ' An ObjectDisposedException from Clear is swallowed so the grid can still be rebuilt.
    Try
      Me.Clear()
    Catch e As System.ObjectDisposedException
      'just eat this one
    End Try

    Try
      docObject.GetProperties(Me)
    Catch e As System.BadImageFormatException
      'just eat this one
    End Try

    ' Takes the incoming object's saved list, which is either its earlier state or the snapshot
    ' added just above, and applies it to the rows that were just built.
    _currentExpansionInfo = docObject.PropertyExpansionInfo
    ApplyGridExpansionInfo(CurrentExpansionInfo)
    Me.ResumeLayout()
    m_blockOnExpandedEvent = False
  End Sub

  ''' <summary>
  ''' Follows the same steps as LoadProperties, with three differences: Clear and GetProperties are
  ''' not wrapped in Try blocks, the grid is not refreshed after being emptied, and the list
  ''' reapplied is the cached _currentExpansionInfo rather than one read from docObject.
  ''' </summary>
  Public Sub LoadPropertiesPostUndoRedo(ByVal docObject As DocObject)
    m_blockOnExpandedEvent = True

    If docObject Is Nothing Then
      If Not CurrentObject Is Nothing Then
        CurrentObject.AddPropertyExpansionInfo(SaveGridExpansionInfo())
      End If

      CurrentObject = Nothing
      Me.Clear()
      Exit Sub
    End If

    If Not CurrentObject Is Nothing Then
      CurrentObject.AddPropertyExpansionInfo(SaveGridExpansionInfo())
      CurrentObject = docObject
    Else
      CurrentObject = docObject
      If CurrentObject.PropertyExpansionInfo Is Nothing Then CurrentObject.AddPropertyExpansionInfo(SaveGridExpansionInfo())
    End If
    Me.SuspendLayout()

    Me.Clear()

    docObject.GetProperties(Me)

    ApplyGridExpansionInfo(CurrentExpansionInfo)
    Me.ResumeLayout()
    m_blockOnExpandedEvent = False
  End Sub

  ''' <summary>
  ''' Walks the root-level rows and the saved list side by side by position, expanding or collapsing
  ''' a row only when its display name equals the saved title at that same position. For example,
  ''' saved [General: expanded, Border: collapsed] against rows [General, Padding, Border] expands
  ''' General, while Border is skipped because position 1 holds Padding. The walk stops once count
  ''' reaches the enumerator's Count, so any extra saved entries are ignored.
  ''' </summary>
  Public Sub ApplyGridExpansionInfo(ByVal gridExpansionInfo As TCollection(Of PropertyExpansionInfoItem))
    Dim count As Integer
    Dim prop As PropertyEnumerator
    Dim title As String = String.Empty

    prop = FirstProperty.GetSiblingEnumerator()

    Dim p As PropertyExpansionInfoItem
    Dim e As Boolean

    For Each p In gridExpansionInfo

      title = p.Title
      e = p.Expanded

      If title = prop.Property.DisplayName Then
        ExpandProperty(prop, e)
      End If

      count = count + 1
      If count >= prop.Count Then
        Exit For
      End If
      prop.MoveNext()
    Next
  End Sub

  ''' <summary>
  ''' Records the display name and expanded state of each root-level row, in display order, so that
  ''' ApplyGridExpansionInfo can match them later by position. A grid with three categories gives
  ''' three items. When there is no enumerator, or it has no rows, the result is an empty
  ''' collection.
  ''' </summary>
  Public Function SaveGridExpansionInfo() As TCollection(Of PropertyExpansionInfoItem)
    Dim count As Integer

    Dim gridExpansionInfo As New TCollection(Of PropertyExpansionInfoItem)
    Dim e As PropertyEnumerator
    e = FirstProperty.GetSiblingEnumerator()

    If e Is Nothing Then
      Return gridExpansionInfo
    End If

    If e.Count < 1 Then
      Return gridExpansionInfo
    End If

    Do
      Dim p As New PropertyExpansionInfoItem
      p.Title = e.Property.DisplayName
      p.Expanded = e.Property.Expanded
      gridExpansionInfo.Add(p)

      count = count + 1
      If count >= e.Count Then
        Exit Do
      End If

      e.MoveNext()
    Loop

    Return gridExpansionInfo
  End Function

#End Region 'Non-base control methods

#Region " Base Control Overrides "

  Protected Overrides Sub OnPropertyChanged(ByVal e As VisualHint.SmartPropertyGrid.PropertyChangedEventArgs)

    'Disable the numbering field if fields on document is true else enable it
    If e.PropertyEnum.Property.Id = PropertyIdEnumeration.ExerciseSetOptionsNumberingFrequencyFieldsOnDocument Then
      Dim enabled As Boolean = CBool(e.PropertyEnum.Property.Value.GetValue())
      Dim ep As PropertyEnumerator = Nothing

      ep = FindProperty(PropertyIdEnumeration.ExerciseSetOptionsNumberingFrequencyNumberOfFieldsInNumber)
      If Not ep Is Nothing Then
        If enabled = True Then
          EnableProperty(ep, False)
        Else
          EnableProperty(ep, True)
        End If
      End If

      ep = FindProperty(PropertyIdEnumeration.ExerciseSetOptionsNumberingIfOnDocumentStartGlobalNumberingAtEachSection)
      If Not ep Is Nothing Then
        If enabled = True Then
          EnableProperty(ep, False)
        Else
          EnableProperty(ep, True)
        End If
      End If

    End If

    ' Tags are compared by their string form, and each match raises its own event. A property with
    ' no Tag always refreshes the document, while a Tag that matches none of the four, such as
    ' Category, raises nothing.
    If Not e.PropertyEnum.Property.Tag Is Nothing Then

      If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.ExerciseSetGenerate.ToString() Then
        DoExerciseSetGenerate()
      End If

      If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.ExerciseSetUpdate.ToString() Then
        DoExerciseSetUpdate()
      End If

      If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.ExerciseSetUpdateSecondary.ToString() Then
        DoExerciseSetUpdateSecondary()
      End If

      If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.DocumentRefresh.ToString() Then
        DoDocumentRefresh()
      End If

    Else
      DoDocumentRefresh()
    End If
    MyBase.OnPropertyChanged(e)

  End Sub

#Region " OnPropertyButtonClicked "

  Public Event OnEdit As EventHandler(Of EditEventArgs)
  ''' <summary>
  ''' The property's Id is cast to PropertyIdEnumeration so handlers of OnEdit can tell which editor
  ''' button was pressed. The event is raised before the base handler runs.
  ''' </summary>
  Protected Overrides Sub OnPropertyButtonClicked(ByVal e As VisualHint.SmartPropertyGrid.PropertyButtonClickedEventArgs)


    RaiseEvent OnEdit(Me, New EditEventArgs(CType(e.PropertyEnum.Property.Id, PropertyIdEnumeration)))
    MyBase.OnPropertyButtonClicked(e)

  End Sub

#End Region 'OnPropertyButtonClicked

#Region " OnPropertySelected "

  Protected Overrides Sub OnPropertySelected(ByVal e As VisualHint.SmartPropertyGrid.PropertySelectedEventArgs)
    MyBase.OnPropertySelected(e)
  End Sub

#End Region 'OnPropertySelected

#Region " OnDisplayPropValue "


  Protected Overrides Sub OnInPlaceCtrlVisible(ByVal e As VisualHint.SmartPropertyGrid.InPlaceCtrlVisibleEventArgs)

    ' Turns on RealtimeChange for the checkbox and radio-button editors of these Ids, so each
    ' click counts as a value change at once and reaches OnPropertyChanged, which also drives the
    ' enable and disable logic above.
    If e.PropertyEnum.Property.Id = PropertyIdEnumeration.CheckBox _
        Or e.PropertyEnum.Property.Id = PropertyIdEnumeration.ExerciseSetOptionsNumberingFrequencyFieldsOnDocument Then

      If TypeOf e.InPlaceCtrl Is PropInPlaceCheckbox Then
        CType(e.InPlaceCtrl, PropInPlaceCheckbox).RealtimeChange = True
      End If
    ElseIf e.PropertyEnum.Property.Id = PropertyIdEnumeration.RadioButton Then
      If TypeOf e.InPlaceCtrl Is PropInPlaceRadioButton Then
        CType(e.InPlaceCtrl, PropInPlaceRadioButton).RealtimeChange = True
      End If
    End If
    MyBase.OnInPlaceCtrlVisible(e)
  End Sub

#End Region 'OnDisplayPropValue

#Region " OnPropertyExpanded "

  ''' <summary>
  ''' Only expansions the user makes are recorded; the whole root-level state is saved again and
  ''' stored on CurrentObject, so it is restored the next time that object is loaded.
  ''' </summary>
  Protected Overrides Sub OnPropertyExpanded(ByVal e As VisualHint.SmartPropertyGrid.PropertyExpandedEventArgs)
    If m_blockOnExpandedEvent = False Then
      If Not CurrentObject Is Nothing Then
        _currentExpansionInfo = SaveGridExpansionInfo()
        CurrentObject.AddPropertyExpansionInfo(CurrentExpansionInfo)
      End If
    End If
    MyBase.OnPropertyExpanded(e)

  End Sub


#End Region 'OnPropertyExpanded

#Region " OnPropertyUpDown "
    ''' <summary>
    ''' Sets the step of the up/down buttons: 1 for ColumnSpacing and 5 for table column spacing.
    ''' For example, "25" with Up becomes "26" in the first case and "30" in the second. Any other
    ''' Id leaves delta at 0, so the value is written back unchanged. Text that does not parse as an
    ''' integer is left as it was.
    ''' </summary>
    Protected Overrides Sub OnPropertyUpDown(ByVal e As VisualHint.SmartPropertyGrid.PropertyUpDownEventArgs)
        Dim value As Integer
        Dim delta As Integer

        Select Case e.PropertyEnum.Property.Id
            Case PropertyIdEnumeration.ColumnSpacing
                If e.ButtonPressed = PropertyUpDownEventArgs.UpDownButtons.Up Then
                    delta = 1
                Else
                    delta = -1
                End If
            Case PropertyIdEnumeration.TableSpacingTable_Column_Spacing
                If e.ButtonPressed = PropertyUpDownEventArgs.UpDownButtons.Up Then
                    delta = 5
                Else
                    delta = -5
                End If
        End Select

        If Integer.TryParse(e.Value, value) Then
            Dim newValue As Integer = value + delta
            e.Value = CStr(newValue)
        End If

        MyBase.OnPropertyUpDown(e)

    End Sub

#End Region 'OnPropertyUpDown

#End Region 'Base Control Overrides

End Class
