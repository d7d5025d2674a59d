Imports System.Windows.Forms

Public Class alertViewForm

    Public Interface alertViewFormDelegate

        Sub didAccept(ByVal textBoxes As List(Of TextBox), ByVal sender As alertViewForm)

        Sub didCancel(ByVal sender As alertViewForm)

    End Interface

    Public Property textBoxes As List(Of TextBox) = New List(Of TextBox)

    Public Property isEditing As Boolean = False

    Public Property delegateObj As alertViewFormDelegate

    Public Sub New(ByVal title As String, ByVal message As String)

        MyBase.New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        Dim labelHeight As Integer = 15
        Me.Size = New Size(Me.Size.Width, Me.Size.Height + labelHeight)

        Dim label As New Label()
        label.Text = message
        label.AutoSize = False
        label.Size = New Point(Me.Size.Width, labelHeight)
        label.Location = New Point(0, 0)

        ' Agregar cualquier inicialización después de la llamada a InitializeComponent().
        panel.Controls.Add(label)

    End Sub

    Public Sub New(ByVal title As String, ByVal message As String, ByVal cancelButtonText As String, ByVal acceptButtonText As String, ByVal ParamArray textFields As String())
        MyBase.New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        btnCancel.Text = cancelButtonText
        btnAccept.Text = acceptButtonText

        Me.Text = title
        Me.Name = title

        Dim labelHeight As Integer = 13
        Dim labelMarginLeft As Integer = 10
        Dim labelMarginTop As Integer = 10
        Dim textBoxHeight As Integer = 17
        Me.Size = New Size(Me.Size.Width, Me.Size.Height + labelHeight + labelMarginTop)

        Dim label As New Label()
        label.Text = message
        label.AutoSize = False
        Dim oneLineWith As Integer = 50
        Dim lines = CInt(message.Length / oneLineWith)
        If lines < 1 Then
            lines = 1
        End If
        label.Size = New Point(Me.Size.Width, labelHeight * lines)
        label.Location = New Point(labelMarginLeft, labelMarginTop)

        ' Agregar cualquier inicialización después de la llamada a InitializeComponent().
        panel.Controls.Add(label)

        Dim counter = 1
        For Each textField As String In textFields
            Dim spaceHeight As Integer = labelHeight + labelMarginTop + textBoxHeight + 20
            label = New Label()
            label.Text = textField
            label.AutoSize = True
            label.Location = New Point(labelMarginLeft, counter * spaceHeight)

            panel.Controls.Add(label)

            Dim textBox As New TextBox()
            textBox.Name = textField
            textBox.Size = New Size((Me.Size.Width - labelMarginLeft * 4), textBox.Size.Height)
            textBox.Location = New Point(labelMarginLeft, (counter * spaceHeight + textBoxHeight))

            If textField.ToString().ToLower().Contains("contraseña") Then
                textBox.UseSystemPasswordChar = True
            End If

            panel.Controls.Add(textBox)
            textBoxes.Add(textBox)

            Me.Size = New Size(Me.Size.Width, Me.Size.Height + spaceHeight)

            counter += 1
        Next

        If textBoxes.Count > 0 Then
            textBoxes(0).Select()
        Else
            btnAccept.Select()
        End If

    End Sub

    Private Sub btnAccept_Click(sender As Object, e As EventArgs) Handles btnAccept.Click
        If Me.delegateObj Is Nothing Then
            Throw New Exception("No se ha establecido delegado")
        End If

        alreadyClosed = True

        Me.delegateObj.didAccept(Me.textBoxes, Me)
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        If Me.delegateObj Is Nothing Then
            Throw New Exception("No se ha establecido delegado")
        End If

        alreadyClosed = True

        Me.delegateObj.didCancel(Me)
        Me.Close()

    End Sub

    Public Property alreadyClosed As Boolean = False

    Private Sub alertViewForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not alreadyClosed Then
            If Me.delegateObj Is Nothing Then
                Throw New Exception("No se ha establecido delegado")
            End If

            alreadyClosed = True

            Me.delegateObj.didCancel(Me)
        End If
    End Sub

End Class
