Imports System
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design


Namespace Properties.Editors
''' <summary>
''' Drop-down editor for the addends string. It holds a control only while one edit is running. The
''' editor classes below repeat this pattern with their own control, width and fallback value.
''' </summary>
Friend Class EditorAddends

    Inherits UITypeEditor
    Implements IDisposable
    'This editor uses a user control and the .NET designer service to provide
    'a drop-down control with smart tags.

    Private editor As EditorAddendsControl


    ''' <summary>
    ''' DropDown makes the grid show an arrow button and host the control under the cell instead of
    ''' opening a separate window.
    ''' </summary>
    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    ''' <summary>
    ''' Nothing here writes to the object being edited; the new value reaches it only through the
    ''' return value.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        ' A missing provider fails at once with ArgumentNullException, before GetService is
        ' reached.
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        'Busy service - this service invokes the smart tag control via a call
        'to DropDownControl.
        Dim dropSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        'Instance the editor if required. We don't want to instance at 
        'initialization as that could cause unnecessary resource load.
        If editor Is Nothing Then
            ' EditValue disposes and clears this field before it returns, so every completed edit
            ' gets a new control. The field is still set on entry only if an earlier edit threw
            ' before reaching its cleanup.
            editor = New EditorAddendsControl
        End If

        'Set value input which we don't copy back to 
        'datasource until the closure is invoked.
        editor.EditorService = dropSvc
        ' Visual Basic names are not case-sensitive, so addends here and Addends below are the
        ' same member. A Nothing value passes through CType as Nothing.
        editor.addends = CType(value, String)
        ' setup runs only after both the service and the value have been assigned.
        editor.setup()

        'Invoke smart tag control. This method won't return until the
        'drop down is closed or dismissed.
        editor.Width = 146
        ' Width and BackColor are set before DropDownControl, which shows the control as it stands
        ' at that moment.
        editor.BackColor = System.Drawing.SystemColors.Control

        dropSvc.DropDownControl(editor)

        'Closure must assign returned value to datasource here. This is
        'assuming the editor object datasource is live in the control.
        Dim s As String = String.Empty
        Try
            ' The result has to be read before the Dispose call below. Only a
            ' NullReferenceException is replaced by the fallback. Any other exception leaves the
            ' method with the control still held in the field.
            s = editor.Addends
        Catch ex As NullReferenceException
            ' The fallback uses the same string form as the property value.
            s = "3"
        End Try
        'Use a dispose pattern to free resources by removing our
        'reference.
        editor.Dispose()
        ' Clearing the field after Dispose means the next edit cannot reuse a disposed control,
        ' and Dispose(Boolean) cannot dispose it a second time.
        editor = Nothing

        Return s
    End Function

    ''' <summary>
    ''' Disposes the control only if one is still held, which after a completed edit is never the
    ''' case. disposedValue is set even when disposing is False, so a later Dispose() call skips the
    ''' control.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso editor IsNot Nothing Then
                editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Drop-down editor for the exponents string. exponents and Exponents name the same member, and a
''' failed read falls back to "2".
''' </summary>
Friend Class EditorExponents

    Inherits UITypeEditor
    Implements IDisposable
    'This editor uses a user control and the .NET designer service to provide
    'a drop-down control with smart tags.

    Private editor As EditorExponentsControl


    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        'Busy service - this service invokes the smart tag control via a call
        'to DropDownControl.
        Dim dropSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        'Instance the editor if required. We don't want to instance at 
        'initialization as that could cause unnecessary resource load.
        If editor Is Nothing Then
            ' A new control is created for each completed edit, because EditValue clears the field
            ' before returning.
            editor = New EditorExponentsControl
        End If

        'Set value input which we don't copy back to 
        'datasource until the closure is invoked.
        editor.EditorService = dropSvc
        editor.exponents = CType(value, String)
        editor.setup()

        'Invoke smart tag control. This method won't return until the
        'drop down is closed or dismissed.
        editor.Width = 118
        editor.BackColor = System.Drawing.SystemColors.Control

        dropSvc.DropDownControl(editor)

        'Closure must assign returned value to datasource here. This is
        'assuming the editor object datasource is live in the control.
        Dim s As String = String.Empty
        Try
            s = editor.Exponents
        Catch ex As NullReferenceException
            s = "2"
        End Try
        'Use a dispose pattern to free resources by removing our
        'reference.
        editor.Dispose()
        editor = Nothing

        Return s
    End Function

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso editor IsNot Nothing Then
                editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Uses EditorExponentsControl2 with the same exponents property and the same fallback of "2" as
''' EditorExponents. The control here is 280 wide instead of 118.
''' </summary>
Friend Class EditorExponents2

    Inherits UITypeEditor
    Implements IDisposable
    'This editor uses a user control and the .NET designer service to provide
    'a drop-down control with smart tags.

    Private editor As EditorExponentsControl2


    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        'Busy service - this service invokes the smart tag control via a call
        'to DropDownControl.
        Dim dropSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        'Instance the editor if required. We don't want to instance at 
        'initialization as that could cause unnecessary resource load.
        If editor Is Nothing Then
            editor = New EditorExponentsControl2
        End If

        'Set value input which we don't copy back to 
        'datasource until the closure is invoked.
        editor.EditorService = dropSvc
        editor.exponents = CType(value, String)
        editor.setup()

        'Invoke smart tag control. This method won't return until the
        'drop down is closed or dismissed.
        editor.Width = 280
        editor.BackColor = System.Drawing.SystemColors.Control

        dropSvc.DropDownControl(editor)

        'Closure must assign returned value to datasource here. This is
        'assuming the editor object datasource is live in the control.
        Dim s As String = String.Empty
        Try
            s = editor.Exponents
        Catch ex As NullReferenceException
            s = "2"
        End Try
        'Use a dispose pattern to free resources by removing our
        'reference.
        editor.Dispose()
        editor = Nothing

        Return s
    End Function

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso editor IsNot Nothing Then
                editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Edits a TCollection(Of PatternItem) instead of a string. No fallback is substituted: whatever
''' Items gives after the drop-down closes is returned.
''' </summary>
Friend Class EditorPatterns

    Inherits UITypeEditor
    Implements IDisposable
    'This editor uses a user control and the .NET designer service to provide
    'a drop-down control with smart tags.

    Private editor As EditorPatternsControl


    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        'Busy service - this service invokes the smart tag control via a call
        'to DropDownControl.
        Dim dropSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        'Instance the editor if required. We don't want to instance at 
        'initialization as that could cause unnecessary resource load.
        If editor Is Nothing Then
            editor = New EditorPatternsControl
        End If

        'Set value input which we don't copy back to 
        'datasource until the closure is invoked.
        editor.EditorService = dropSvc
        ' A value of any other type throws InvalidCastException here; Nothing passes through, and
        ' Items is then set to Nothing.
        editor.Items = CType(value, MyCollections.TCollection(Of PatternItem))
        editor.Setup()

        'Invoke smart tag control. This method won't return until the
        'drop down is closed or dismissed.
        editor.Width = 146
        editor.BackColor = System.Drawing.SystemColors.Control

        dropSvc.DropDownControl(editor)

        'Closure must assign returned value to datasource here. This is
        'assuming the editor object datasource is live in the control.
        Dim s = editor.Items
        'Use a dispose pattern to free resources by removing our
        'reference.
        editor.Dispose()
        editor = Nothing

        ' Returned exactly as Items gave it, and read before the control was disposed.
        Return s
    End Function

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso editor IsNot Nothing Then
                editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Drop-down editor for the decimal-places string. A failed read falls back to "0".
''' </summary>
Friend Class EditorDecimalPlaces

    Inherits UITypeEditor
    Implements IDisposable
    'This editor uses a user control and the .NET designer service to provide
    'a drop-down control with smart tags.

    Private editor As EditorDecimalPlacesControl


    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        'Busy service - this service invokes the smart tag control via a call
        'to DropDownControl.
        Dim dropSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        'Instance the editor if required. We don't want to instance at 
        'initialization as that could cause unnecessary resource load.
        If editor Is Nothing Then
            editor = New EditorDecimalPlacesControl
        End If

        'Set value input which we don't copy back to 
        'datasource until the closure is invoked.
        editor.EditorService = dropSvc
        ' Decimals is assigned and later read under the same name.
        editor.Decimals = CType(value, String)
        editor.Setup()

        'Invoke smart tag control. This method won't return until the
        'drop down is closed or dismissed.
        editor.Width = 118
        editor.BackColor = System.Drawing.SystemColors.Control

        dropSvc.DropDownControl(editor)

        'Closure must assign returned value to datasource here. This is
        'assuming the editor object datasource is live in the control.
        Dim s As String = String.Empty
        Try
            s = editor.Decimals
        Catch ex As NullReferenceException
            s = "0"
        End Try
        'Use a dispose pattern to free resources by removing our
        'reference.
        editor.Dispose()
        editor = Nothing

        Return s
    End Function

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso editor IsNot Nothing Then
                editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Same property name and the same "0" fallback as EditorDecimalPlaces, but it uses
''' EditorDecimalsControl at a width of 175.
''' </summary>
Friend Class EditorDecimals

    Inherits UITypeEditor
    Implements IDisposable
    'This editor uses a user control and the .NET designer service to provide
    'a drop-down control with smart tags.

    Private editor As EditorDecimalsControl


    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        'Busy service - this service invokes the smart tag control via a call
        'to DropDownControl.
        Dim dropSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        'Instance the editor if required. We don't want to instance at 
        'initialization as that could cause unnecessary resource load.
        If editor Is Nothing Then
            editor = New EditorDecimalsControl
        End If

        'Set value input which we don't copy back to 
        'datasource until the closure is invoked.
        editor.EditorService = dropSvc
        editor.Decimals = CType(value, String)
        editor.Setup()

        'Invoke smart tag control. This method won't return until the
        'drop down is closed or dismissed.
        editor.Width = 175
        editor.BackColor = System.Drawing.SystemColors.Control

        dropSvc.DropDownControl(editor)

        'Closure must assign returned value to datasource here. This is
        'assuming the editor object datasource is live in the control.
        Dim s As String = String.Empty
        Try
            s = editor.Decimals
        Catch ex As NullReferenceException
            s = "0"
        End Try
        'Use a dispose pattern to free resources by removing our
        'reference.
        editor.Dispose()
        editor = Nothing

        Return s
    End Function

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso editor IsNot Nothing Then
                editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Drop-down editor for a pipe-separated list of denominators.
''' </summary>
Friend Class EditorDenominators

    Inherits UITypeEditor
    Implements IDisposable
    'This editor uses a user control and the .NET designer service to provide
    'a drop-down control with smart tags.

    Private editor As EditorDenominatorsControl


    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        'Busy service - this service invokes the smart tag control via a call
        'to DropDownControl.
        Dim dropSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        'Instance the editor if required. We don't want to instance at 
        'initialization as that could cause unnecessary resource load.
        If editor Is Nothing Then
            editor = New EditorDenominatorsControl
        End If

        'Set value input which we don't copy back to 
        'datasource until the closure is invoked.
        editor.EditorService = dropSvc
        editor.Denominators = CType(value, String)
        editor.Setup()

        'Invoke smart tag control. This method won't return until the
        'drop down is closed or dismissed.
        editor.Width = 176
        ' No BackColor is assigned in this editor, so the control keeps its own colour.
        dropSvc.DropDownControl(editor)

        'Closure must assign returned value to datasource here. This is
        'assuming the editor object datasource is live in the control.
        Dim s As String = String.Empty
        Try
            s = editor.Denominators
        Catch ex As NullReferenceException
            ' Five entries separated by |: 3, 4, 5, 6 and 8.
            s = "3|4|5|6|8"
        End Try
        'Use a dispose pattern to free resources by removing our
        'reference.
        editor.Dispose()
        editor = Nothing

        Return s
    End Function

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso editor IsNot Nothing Then
                editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Drop-down editor for the pipe-separated quick-fact values.
''' </summary>
Friend Class EditorQuickFacts

    Inherits UITypeEditor
    Implements IDisposable
    'This editor uses a user control and the .NET designer service to provide
    'a drop-down control with smart tags.

    Private editor As EditorQuickFactsControl


    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        'Busy service - this service invokes the smart tag control via a call
        'to DropDownControl.
        Dim dropSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        'Instance the editor if required. We don't want to instance at 
        'initialization as that could cause unnecessary resource load.
        If editor Is Nothing Then
            editor = New EditorQuickFactsControl
        End If

        'Set value input which we don't copy back to 
        'datasource until the closure is invoked.
        editor.EditorService = dropSvc
        editor.Values = CType(value, String)
        editor.Setup()

        'Invoke smart tag control. This method won't return until the
        'drop down is closed or dismissed.
        editor.Width = 150
        dropSvc.DropDownControl(editor)

        'Closure must assign returned value to datasource here. This is
        'assuming the editor object datasource is live in the control.
        Dim s As String = String.Empty
        Try
            s = editor.Values
        Catch ex As NullReferenceException
            ' Nine entries separated by |, 1 through 9.
            s = "1|2|3|4|5|6|7|8|9"
        End Try
        'Use a dispose pattern to free resources by removing our
        'reference.
        editor.Dispose()
        editor = Nothing

        Return s
    End Function

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso editor IsNot Nothing Then
                editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Drop-down editor for the measurement-units string. A failed read falls back to the single value
''' "cm".
''' </summary>
Friend Class EditorMeasurementUnits

    Inherits UITypeEditor
    Implements IDisposable
    'This editor uses a user control and the .NET designer service to provide
    'a drop-down control with smart tags.

    Private editor As EditorMeasurementUnitsControl


    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        'Busy service - this service invokes the smart tag control via a call
        'to DropDownControl.
        Dim dropSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        'Instance the editor if required. We don't want to instance at 
        'initialization as that could cause unnecessary resource load.
        If editor Is Nothing Then
            editor = New EditorMeasurementUnitsControl
        End If

        'Set value input which we don't copy back to 
        'datasource until the closure is invoked.
        editor.EditorService = dropSvc
        editor.Units = CType(value, String)
        editor.Setup()

        'Invoke smart tag control. This method won't return until the
        'drop down is closed or dismissed.
        editor.Width = 144
        dropSvc.DropDownControl(editor)

        'Closure must assign returned value to datasource here. This is
        'assuming the editor object datasource is live in the control.
        Dim s As String = String.Empty
        Try
            s = editor.Units
        Catch ex As NullReferenceException
            s = "cm"
        End Try

        'Use a dispose pattern to free resources by removing our
        'reference.
        editor.Dispose()
        editor = Nothing

        Return s
    End Function

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso editor IsNot Nothing Then
                editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Drop-down editor for the money-units string. It has the same width as EditorMeasurementUnits but
''' a different control and fallback.
''' </summary>
Friend Class EditorMoneyUnits

    Inherits UITypeEditor
    Implements IDisposable
    'This editor uses a user control and the .NET designer service to provide
    'a drop-down control with smart tags.

    Private editor As EditorMoneyUnitsControl


    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        'Busy service - this service invokes the smart tag control via a call
        'to DropDownControl.
        Dim dropSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        'Instance the editor if required. We don't want to instance at 
        'initialization as that could cause unnecessary resource load.
        If editor Is Nothing Then
            editor = New EditorMoneyUnitsControl
        End If

        'Set value input which we don't copy back to 
        'datasource until the closure is invoked.
        editor.EditorService = dropSvc
        editor.Units = CType(value, String)
        editor.Setup()

        'Invoke smart tag control. This method won't return until the
        'drop down is closed or dismissed.
        editor.Width = 144
        dropSvc.DropDownControl(editor)

        'Closure must assign returned value to datasource here. This is
        'assuming the editor object datasource is live in the control.
        Dim s As String = String.Empty
        Try
            s = editor.Units
        Catch ex As NullReferenceException
            ' Three entries separated by |: 3, 4 and 5.
            s = "3|4|5"
        End Try
        'Use a dispose pattern to free resources by removing our
        'reference.
        editor.Dispose()
        editor = Nothing

        Return s
    End Function

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso editor IsNot Nothing Then
                editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Drop-down editor for the variable-letters string. letters and Letters name the same member, and
''' a failed read falls back to "y".
''' </summary>
Friend Class EditorVariableLetters

    Inherits UITypeEditor
    Implements IDisposable
    'This editor uses a user control and the .NET designer service to provide
    'a drop-down control with smart tags.

    Private editor As EditorVariableLettersControl


    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        'Busy service - this service invokes the smart tag control via a call
        'to DropDownControl.
        Dim dropSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        'Instance the editor if required. We don't want to instance at 
        'initialization as that could cause unnecessary resource load.
        If editor Is Nothing Then
            editor = New EditorVariableLettersControl
        End If

        'Set value input which we don't copy back to 
        'datasource until the closure is invoked.
        editor.EditorService = dropSvc
        editor.letters = CType(value, String)
        editor.setup()

        'Invoke smart tag control. This method won't return until the
        'drop down is closed or dismissed.
        editor.Width = 144
        dropSvc.DropDownControl(editor)

        'Closure must assign returned value to datasource here. This is
        'assuming the editor object datasource is live in the control.
        Dim s As String = String.Empty
        Try
            s = editor.Letters
        Catch ex As NullReferenceException
            s = "y"
        End Try
        'Use a dispose pattern to free resources by removing our
        'reference.
        editor.Dispose()
        editor = Nothing

        Return s
    End Function

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso editor IsNot Nothing Then
                editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Drop-down editor for the percents string. percents and Percents name the same member, and a
''' failed read falls back to "0".
''' </summary>
Friend Class EditorPercent

    Inherits UITypeEditor
    Implements IDisposable
    'This editor uses a user control and the .NET designer service to provide
    'a drop-down control with smart tags.

    Private editor As EditorPercentControl


    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        'Busy service - this service invokes the smart tag control via a call
        'to DropDownControl.
        Dim dropSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        'Instance the editor if required. We don't want to instance at 
        'initialization as that could cause unnecessary resource load.
        If editor Is Nothing Then
            editor = New EditorPercentControl
        End If

        'Set value input which we don't copy back to 
        'datasource until the closure is invoked.
        editor.EditorService = dropSvc
        editor.percents = CType(value, String)
        editor.setup()

        'Invoke smart tag control. This method won't return until the
        'drop down is closed or dismissed.
        editor.Width = 176
        dropSvc.DropDownControl(editor)

        'Closure must assign returned value to datasource here. This is
        'assuming the editor object datasource is live in the control.
        Dim s As String = String.Empty
        Try
            s = editor.Percents
        Catch ex As NullReferenceException
            s = "0"
        End Try
        'Use a dispose pattern to free resources by removing our
        'reference.
        editor.Dispose()
        editor = Nothing

        Return s
    End Function

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso editor IsNot Nothing Then
                editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Modal colour editor built on ColorDialog. The custom colour palette is shared through
''' GlobalSettings, so colours added in one dialog appear in the next.
''' </summary>
Friend Class EditorColor

    Inherits UITypeEditor
    Implements IDisposable
    'This editor uses the standard WinForms color dialog as the editor
    'window. This is slightly unusual: in general, you should not
    'show windows or message boxes in a designer.


    Private editor As ColorDialog


    ''' <summary>
    ''' Modal gives the grid an ellipsis button. EditValue shows the dialog itself and never asks
    ''' the provider for IWindowsFormsEditorService.
    ''' </summary>
    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    ''' <summary>
    ''' A Nothing value becomes an empty Color when cast, before the dialog opens.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

        'Instance the editor if required. We don't want to instance at 
        'initialization as that could cause unnecessary resource load.
        If editor Is Nothing Then
            editor = New ColorDialog
        End If

        ' The shared palette is loaded before the dialog is shown and written back after it
        ' closes.
        editor.CustomColors = GlobalSettings.CustomColors

        'Set value input which we don't copy back to 
        'datasource until the closure is invoked.
        editor.Color = CType(value, Color)

        'Invoke window which will be centered over the
        'parent form.
        editor.ShowDialog()

        'Closure must assign returned value to datasource here. This is
        'assuming the editor object datasource is live in the control.

        Dim s As Color = editor.Color

        ' The dialog result is not checked, so Color and CustomColors are read back whichever
        ' button closed the dialog.
        GlobalSettings.CustomColors = editor.CustomColors

        'Use a dispose pattern to free resources by removing our
        'reference.
        editor.Dispose()
        editor = Nothing

        Return s
    End Function

    ''' <summary>
    ''' Returning True makes the grid call PaintValue to draw a swatch next to the value.
    ''' </summary>
    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)
        If e Is Nothing Then
            Throw New ArgumentNullException("e")
        End If
        'This method uses GDI+ to draw a representative simple color in
        'the drop-down. This is rendered at all times so that the user 
        'sees the selected color without clicking edit to see the dialog.
        Dim c As Color = CType(e.Value, Color)
        ' A Nothing value gives Color.Empty, which has zero alpha, so the swatch is filled fully
        ' transparent. A value that is not a Color throws InvalidCastException in the cast above.
        Dim b As New SolidBrush(c)
        e.Graphics.FillRectangle(b, e.Bounds)
        ' The brush exists only for this single fill.
        b.Dispose()
    End Sub


    ''' <summary>
    ''' Disposes the dialog only if one is still held. EditValue clears the field after each dialog,
    ''' so a completed edit leaves nothing to dispose here.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso editor IsNot Nothing Then
                editor.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
