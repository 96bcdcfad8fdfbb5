' Stand-in for the Windows host (UWP): only the Windows Runtime members that src/ calls, drawn with
' Windows Forms. Speech comes from espeak-ng; there is no sound device, so nothing is played.
Namespace Global.Windows.ApplicationModel.Activation
    Public Class LaunchActivatedEventArgs
    End Class
End Namespace

Namespace Global.Windows.Media.SpeechSynthesis
    Public Class SpeechSynthesisStream
        Inherits IO.MemoryStream
        Public ReadOnly Property ContentType As String = "audio/wav"
    End Class

    Public Class SpeechSynthesizer
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Nothing is held between calls.
        End Sub

        Public Async Function SynthesizeTextToStreamAsync(text As String) As Task(Of SpeechSynthesisStream)
            Dim espeak = Process.Start(New ProcessStartInfo("espeak-ng", "-v ja --stdout """ & text & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim stream As New SpeechSynthesisStream()
            Await espeak.StandardOutput.BaseStream.CopyToAsync(stream)
            stream.Position = 0
            Return stream
        End Function
    End Class
End Namespace

Namespace Global.Windows.UI.Xaml
    Public Enum Visibility
        Visible
        Collapsed
    End Enum

    Public Class RoutedEventArgs
        Inherits EventArgs
    End Class

    Public Class DispatcherTimer
        Inherits WF.Timer
        ''' <summary>
        ''' A zero interval throws here, because a Windows Forms timer takes only values of one or
        ''' more milliseconds, while the UWP DispatcherTimer accepts zero; fractions of a
        ''' millisecond are also rounded away.
        ''' </summary>
        Public Shadows WriteOnly Property Interval As TimeSpan
            Set(value As TimeSpan)
                MyBase.Interval = CInt(value.TotalMilliseconds)
            End Set
        End Property
    End Class

    Public Class Window
        Inherits WF.Form
        <ThreadStatic> Private Shared _current As Window

        ' One window a thread, as each view of the host has its own.
        Public Shared ReadOnly Property Current As Window
            Get
                If _current Is Nothing Then _current = New Window With {.Width = 700, .Height = 680}
                Return _current
            End Get
        End Property

        Public WriteOnly Property Content As WF.Control
            Set(value As WF.Control)
                Controls.Clear()
                Controls.Add(value)
                value.Dock = WF.DockStyle.Fill
            End Set
        End Property

        Public Shadows Sub Activate()
            Show()
        End Sub
    End Class

    Public Class Application
        ' The message loop is left to Main.
        Public Shared Sub Start(callback As Func(Of Application))
            callback().OnLaunched(New LaunchActivatedEventArgs())
        End Sub

        Protected Overridable Sub OnLaunched(e As LaunchActivatedEventArgs)
        End Sub

        ' Builds the component from its .xaml beside the program: the elements that the stand-in has types
        ' for, nested as in the file, with the attributes those types have, each x:Name handed to its field.
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
            Build(XElement.Load(AppDomain.CurrentDomain.BaseDirectory & resourceLocator.AbsolutePath), component, component)
        End Sub

        Private Shared Sub Build(element As XElement, target As Object, component As Object)
            For Each attribute In element.Attributes()
                Dim name = attribute.Name.LocalName
                If name = "Name" Then component.GetType().GetProperty(attribute.Value, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(component, target)
                Dim member = target.GetType().GetProperty(If(name = "Content", "Text", name))
                ' One number is a uniform thickness.
                Dim text = If(name = "Margin" AndAlso Not attribute.Value.Contains(","), String.Join(",", Enumerable.Repeat(attribute.Value, 4)), attribute.Value)
                member?.SetValue(target, ComponentModel.TypeDescriptor.GetConverter(member.PropertyType).ConvertFromInvariantString(text))
            Next
            For Each child In element.Elements()
                Dim parts = child.Name.LocalName.Split("."c)
                Dim type = System.Type.GetType("Windows.UI.Xaml.Controls." & parts(0))
                If parts.Length = 2 Then
                    ' A template shows the property that it binds.
                    Dim binding = child.Descendants().Attributes().FirstOrDefault(Function(a) a.Value.StartsWith("{Binding "))
                    If binding IsNot Nothing Then target.GetType().GetProperty(parts(1)).SetValue(target, binding.Value.Substring(9).TrimEnd("}"c))
                ElseIf type IsNot Nothing Then
                    Dim control = Activator.CreateInstance(type)
                    Build(child, control, component)
                    target.Controls.Add(control)
                End If
            Next
        End Sub
    End Class
End Namespace

Namespace Global.Windows.UI.Xaml.Controls
    Public Class SelectionChangedEventArgs
        Inherits RoutedEventArgs
    End Class

    Public Class Page
        Inherits WF.Panel
    End Class

    Public Class Grid
        Inherits WF.FlowLayoutPanel
        Public Sub New()
            Dock = WF.DockStyle.Fill
            FlowDirection = WF.FlowDirection.TopDown
        End Sub
    End Class

    ' Left to right, as the page's panels are Horizontal.
    Public Class StackPanel
        Inherits WF.FlowLayoutPanel
        Public Sub New()
            AutoSize = True
        End Sub
    End Class

    Public Class TextBox
        Inherits WF.TextBox
    End Class

    Public Class TextBlock
        Inherits WF.Label
        Public Sub New()
            AutoSize = True
        End Sub

        Public Shadows WriteOnly Property Visibility As Xaml.Visibility
            Set(value As Xaml.Visibility)
                Visible = value = Xaml.Visibility.Visible
            End Set
        End Property
    End Class

    Public Class Button
        Inherits WF.Button
        Public Shadows Event Click(sender As Object, e As RoutedEventArgs)

        ''' <summary>
        ''' Write-only here, unlike UWP's Control.IsEnabled, which can also be read.
        ''' </summary>
        Public WriteOnly Property IsEnabled As Boolean
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            RaiseEvent Click(Me, New RoutedEventArgs())
        End Sub
    End Class

    Public Class ComboBox
        Inherits WF.ComboBox
        Public Event SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        Public Sub New()
            DropDownStyle = WF.ComboBoxStyle.DropDownList
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs())
        End Sub
    End Class

    ' Each item is a tile that shows the property its template binds; a tap selects it.
    Public Class GridView
        Inherits WF.FlowLayoutPanel
        Public Event SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Public Property ItemTemplate As String
        Private _selectedItem As Object

        Public Sub New()
            Size = New Drawing.Size(540, 460)
        End Sub

        Public WriteOnly Property ItemsSource As IEnumerable
            Set(value As IEnumerable)
                Controls.Clear()
                SelectedItem = Nothing
                For Each item In If(value, {})
                    Dim tile As New WF.Button With {.Size = New Drawing.Size(80, 80), .Text = item.GetType().GetProperty(ItemTemplate).GetValue(item)}
                    AddHandler tile.Click, Sub() SelectedItem = item
                    Controls.Add(tile)
                Next
            End Set
        End Property

        Public Property SelectedItem As Object
            Get
                Return _selectedItem
            End Get
            Set(value As Object)
                If value Is _selectedItem Then Return
                _selectedItem = value
                RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs())
            End Set
        End Property
    End Class

    ' It keeps the stream that it is given and plays nothing.
    Public Class MediaElement
        Inherits WF.Control
        Public Property Stream As IO.Stream

        Public Sub New()
            Visible = False
        End Sub

        ''' <summary>
        ''' The mimeType argument is ignored here, while UWP's MediaElement uses it to identify the
        ''' content of the stream.
        ''' </summary>
        Public Sub SetSource(stream As IO.Stream, mimeType As String)
            Me.Stream = stream
        End Sub

        Public Sub Play()
        End Sub
    End Class
End Namespace
