Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The user at the screen: a timer on the UI thread answers every modal dialog the program opens.
''' Message boxes are read and confirmed; the InputBox and the file dialogs get the next of the
''' given inputs typed in and their accept button pressed; FormBlackbox is read and closed.
''' </summary>
Friend Class Bediener
    Implements IDisposable

    Public ReadOnly Meldungen As New List(Of String)
    Public ReadOnly Blackbox As New List(Of String)
    Private ReadOnly Eingaben As Queue(Of String)
    Private WithEvents Uhr As New Timer With {.Interval = 50}

    Sub New(ParamArray Eingaben() As String)
        Me.Eingaben = New Queue(Of String)(Eingaben)
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        ' Mono's file dialogs fall back to the desktop folder, which a new machine may lack.
        IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        Uhr.Start()
    End Sub

    Private Sub Uhr_Tick(sender As Object, e As EventArgs) Handles Uhr.Tick
        Dim Fenster As Form = Nothing, Text As FieldInfo
        ' The dialog in front is the last modal one opened.
        For Each Offen As Form In Application.OpenForms
            If Offen.Modal And Offen.Visible Then Fenster = Offen
        Next
        If Fenster Is Nothing Then Exit Sub
        Text = Fenster.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If Text IsNot Nothing Then
            Meldungen.Add(CStr(Text.GetValue(Fenster)))
            Fenster.Close()
        ElseIf TypeOf Fenster Is FormBlackbox Then
            For Each Tabelle As DataGridView In {CType(Fenster, FormBlackbox).DataGridViewZähler, CType(Fenster, FormBlackbox).DataGridViewProtokoll}
                For Each Zeile As DataGridViewRow In Tabelle.Rows
                    Blackbox.Add(String.Join(" ", Zeile.Cells.Cast(Of DataGridViewCell).Select(Function(Zelle) CStr(Zelle.Value))))
                Next
            Next
            CType(Fenster, FormBlackbox).ButtonSchließen.PerformClick()
        ElseIf Eingaben.Count > 0 Then
            ' InputBox: a TextBox; file dialogs: the editable file name ComboBox.
            For Each Feld As Control In Fenster.Controls
                If TypeOf Feld Is TextBox OrElse (Feld.GetType() Is GetType(ComboBox) AndAlso CType(Feld, ComboBox).DropDownStyle = ComboBoxStyle.DropDown) Then Feld.Text = Eingaben.Dequeue()
            Next
            For Each Knopf As Control In Fenster.Controls
                ' Pressed after this tick, so that a dialog the press opens gets answered too.
                If TypeOf Knopf Is Button AndAlso {"OK", "Open", "Save"}.Contains(Knopf.Text) Then Fenster.BeginInvoke(New MethodInvoker(AddressOf CType(Knopf, Button).PerformClick))
            Next
        End If
    End Sub

    ''' <summary>A key pressed while the form has the focus; KeyPreview hands it to the form first.</summary>
    Public Shared Sub Taste(Fenster As Form, Tasten As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Fenster, {New KeyEventArgs(Tasten)})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Uhr.Dispose()
    End Sub
End Class
