Imports System.Reflection
Imports System.Windows.Forms.Design
Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Properties.Editors

''' <summary>
''' The designer resources (.resx) of the forms and drop-down editors: each one is found by
''' InitializeComponent, captions the window, and the check-box texts read back as values.
''' </summary>
Public Class FormResourcesTests

    ' An argument for a dialog's constructor: a small table for the table-drill editors, an empty
    ' collection for the selectors and list editors.
    Private Shared Function CreateArgument(ByVal parameterType As Type) As Object
        ' A ValuesTable is built before use. Every other parameter type comes from its
        ' parameterless constructor, and Activator throws MissingMethodException if there is none.
        If parameterType Is GetType(ValuesTable) Then
            Dim table As New ValuesTable()
            table.Build(OperationsEnumeration.Multiplication, 3, 3)
            Return table
        End If
        Return Activator.CreateInstance(parameterType)
    End Function

    <Fact>
    Public Sub EachFormAndDropDownIsBuiltFromItsResourcesAndCaptioned()
        ' The program's assembly is reached through DocumentUI.
        Dim program As Assembly = GetType(DocumentUI).Assembly
        Dim resourceNames As String() = program.GetManifestResourceNames()
        ' Keeps concrete Control types whose full name plus ".resources" is a manifest resource,
        ' the name under which a class's .resx is embedded.
        Dim types As List(Of Type) = program.GetTypes().Where(Function(t) GetType(Control).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso resourceNames.Contains(t.FullName & ".resources")).ToList()

        ' The lower bound guards against a filter that quietly matches too few types; the message
        ' shows how many were found.
        Assert.True(types.Count >= 91, types.Count & " forms have resources")
        For Each formType As Type In types
            ' Takes the public constructor with the fewest parameters; First throws if the type
            ' has no public constructor.
            Dim constructor As ConstructorInfo = formType.GetConstructors().OrderBy(Function(c) c.GetParameters().Length).First()
            Dim arguments As Object() = constructor.GetParameters().Select(Function(p) CreateArgument(p.ParameterType)).ToArray()
            ' Building the control runs its InitializeComponent; Using disposes each control once
            ' it has been checked.
            Using control As Control = DirectCast(constructor.Invoke(arguments), Control)
                If TypeOf control Is Form Then
                    Assert.False(String.IsNullOrEmpty(control.Text), formType.FullName & " has no caption")
                Else
                    Assert.NotEqual(New Size(150, 150), control.Size)
                End If
            End Using
        Next
    End Sub

    ' Plays the property grid's part: shows the drop-down, ticks the "km" box and clicks OK.
    Private Class TickingEditorService
        Implements IWindowsFormsEditorService, IServiceProvider

        ''' <summary>
        ''' One object serves as both provider and editor service, since GetService returns itself
        ''' for any requested type.
        ''' </summary>
        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            Return Me
        End Function

        Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
            ' DirectCast throws if the editor drops down any other control.
            Dim dropDown As EditorMeasurementUnitsControl = DirectCast(control, EditorMeasurementUnitsControl)
            ' The drop-down is shown on a host form so its controls run as they would on screen;
            ' it is removed before the Using ends so that disposing the host does not dispose it.
            Using host As New Form()
                host.Controls.Add(dropDown)
                host.Show()
                ' Cast throws if the panel holds anything but check boxes, and First throws if
                ' none reads "km".
                dropDown.TableLayoutPanel1.Controls.Cast(Of CheckBox)().First(Function(c) c.Text = "km").Checked = True
                dropDown.ButtonOk.PerformClick()
                host.Controls.Remove(dropDown)
            End Using
        End Sub

        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub

        ''' <summary>
        ''' No dialog is shown; the measurement-units editor is used only as a drop-down here.
        ''' </summary>
        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return DialogResult.None
        End Function
    End Class

    <Fact>
    Public Sub MeasurementUnitsDropDownReturnsTheCheckedUnits()
        Dim editor As New EditorMeasurementUnits()

        ' Starting from "cm" with "km" ticked, the result must hold both units, in that order,
        ' joined by "|".
        Dim units As Object = editor.EditValue(Nothing, New TickingEditorService(), "cm")

        Assert.Equal("cm|km", units)
    End Sub

End Class
