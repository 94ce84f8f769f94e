' Displays one exception in a dialog: TextBox1 shows the exception property named by the combo
' box's selection, and TextBox2 shows the caller's remarks. The constructor shows the requested
' view, after which showText and the combo's change handler call each other, with skipFlag ending
' that loop. The window title names the outermost method in the exception's trace, and the
' inner-exception button opens another instance of this dialog on the inner exception.
Imports LfUtilities.Util
Imports System.Reflection

Public Class FEShowException

    Private exc As Exception
    Private remrk As String

    Property ExProperty() As Exception
        Get
            Return exc
        End Get
        Set(ByVal Value As Exception)
            exc = Value
        End Set
    End Property

    Property RemrkProperty() As String
        Get
            Return remrk
        End Get
        Set(ByVal Value As String)
            remrk = Value
        End Set
    End Property


    ''' <summary>
    ''' ex must not be Nothing, since its InnerException is read here; showWhat is trimmed and
    ''' upper-cased, so "stacktrace " and "StackTrace" pick the same view.
    ''' </summary>
    Sub New(ByVal ex As Exception, Optional ByVal showWhat As String = "Message", Optional ByVal remarks As String = "")
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.exc = ex
        Me.remrk = remarks
        ' Passing False lets refreshCombo move the combo to match the view, and a selection change
        ' there fires the change handler, which redraws the text with skipFlag True.
        showText(showWhat, False)

        ' Disable /Enable InnerException Button
        If ex.InnerException Is Nothing Then
            Me.btInnerEx.Enabled = False
        Else
            Me.btInnerEx.Enabled = True
        End If

        ' setze Titel in Fenster
        Dim meth As String = getExecutingMethodName()
        If Not IsEmpty(meth) Then Me.Text = "Exception in " + meth
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FEShowException_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The view chosen in the constructor stays.
        If ComboBox1.SelectedIndex < 0 Then ComboBox1.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Maps a view name to combo index 0 to 5, sending any other name, DATA included, to 0;
    ''' skipFlag True does nothing, so a showText started by the change handler does not set the
    ''' index again.
    ''' </summary>
    Private Sub refreshCombo(ByVal st As String, Optional ByVal skipFlag As Boolean = False)
        If skipFlag = False Then
            st = st.Trim.ToUpper
            If st = "MESSAGE" Then
                ComboBox1.SelectedIndex = 0
            ElseIf st = "SOURCE" Then
                ComboBox1.SelectedIndex = 1
            ElseIf st = "STACKTRACE" Then
                ComboBox1.SelectedIndex = 2
            ElseIf st = "TARGETSITE" Then
                ComboBox1.SelectedIndex = 3
            ElseIf st = "INNEREXCEPTION" Then
                ComboBox1.SelectedIndex = 4
            ElseIf st = "HELPLINK" Then
                ComboBox1.SelectedIndex = 5
            Else
                ComboBox1.SelectedIndex = 0
            End If
        End If
    End Sub


    Private Sub showText(ByVal st As String, ByVal skipFlag As Boolean)
        st = st.Trim.ToUpper
        TextBox2.Text = Me.RemrkProperty
        TextBox1.Text = ""
        If st = "MESSAGE" Then
            TextBox1.Text = exc.Message
        ElseIf st = "SOURCE" Then
            Try
                TextBox1.Text = exc.Source
            Catch ex As Exception

            End Try
        ElseIf st = "STACKTRACE" Then
            Try
                TextBox1.Text = exc.StackTrace
            Catch ex As Exception

            End Try
        ElseIf st = "TARGETSITE" Then
            Try
                TextBox1.Text = exc.TargetSite.ToString
            Catch ex As Exception

            End Try
        ElseIf st = "INNEREXCEPTION" Then
            Try
                If Not exc.InnerException Is Nothing Then
                    TextBox1.Text = exc.InnerException.ToString
                End If
            Catch ex As Exception

            End Try
        ElseIf st = "HELPLINK" Then
            If Not exc.HelpLink Is Nothing Then
                TextBox1.Text = exc.HelpLink.ToString
            End If
        ElseIf st = "DATA" Then
            ' Each entry becomes two lines, key then value, each ending in a colon: key "id" with
            ' value 5 gives "id:" and "5:" on separate lines.
            If exc.Data.Count > 0 Then
                Dim z As String = ""
                Dim en As IDictionaryEnumerator = exc.Data.GetEnumerator()
                While en.MoveNext()
                    Dim de As DictionaryEntry = CType(en.Current, DictionaryEntry)
                    z = z & de.Key & ":" & vbCrLf
                    z = z & de.Value & ":" & vbCrLf
                End While
                TextBox1.Text = z
            End If
        End If

        refreshCombo(st, skipFlag)
    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The selected item's text is used as the view name, so the combo entries must spell the
        ' names showText tests, in any letter case.
        Dim z As String = ComboBox1.SelectedItem

        showText(z, True)
    End Sub

    Private Sub btInnerEx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btInnerEx.Click
        ' The nested dialog opens on its default message view, and its own button is enabled only
        ' if this inner exception has a further inner exception, so the chain can be followed
        ' level by level.
        Dim frv As New FEShowException(exc.InnerException)
        frv.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        frv.Dispose()

    End Sub

    Private Function getExecutingMethodName() As String
        Dim methodName As String = "Unknown"
        Dim st As New Diagnostics.StackTrace(exc, True)

        Dim sf As Diagnostics.StackFrame
        Dim met As MethodBase

        If st.FrameCount > 0 Then
            ' The last frame is the one farthest from the throw point; with no frames, as for an
            ' exception that was never thrown, the name stays "Unknown".
            sf = st.GetFrame(st.FrameCount - 1)
            met = sf.GetMethod
            methodName = met.DeclaringType.FullName + "." + met.Name
        End If
        Return methodName
    End Function

End Class
