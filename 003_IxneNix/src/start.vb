''' <summary>
''' Runs the tray side of the program. The constructor records the version and program folder in
''' localSettings and waits for the updater process to exit. It then builds the tray icon and its
''' context menu, and starts a timer that has a new printerBrain check for work every four seconds.
''' The icon, menu, status label and timers are created on first access through their properties, so
''' the init methods need no null checks of their own. Menu items start the updater or another
''' program, open the forms window, show an about box, or exit the process.
''' </summary>
Public Class start

    Private _icon As NotifyIcon
    Private _menu As ContextMenuStrip
    Private _timerSingleClickOnIcon As Timer
    Private _timerCheckPrinterDocuments As Timer
    Private _status As ToolStripLabel
    Dim sem As New System.Threading.Semaphore(initialCount:=1, maximumCount:=1)

    Public Property icon As NotifyIcon
        Get
            If _icon Is Nothing Then
                _icon = New NotifyIcon
            End If
            Return _icon
        End Get
        Set(value As NotifyIcon)
            _icon = value
        End Set
    End Property

    Public Property status As ToolStripLabel
        Get
            If _status Is Nothing Then
                _status = New ToolStripLabel
            End If
            Return _status
        End Get
        Set(value As ToolStripLabel)
            _status = value
        End Set
    End Property

    Public Property timerSingleClickOnIcon As Timer
        Get
            If _timerSingleClickOnIcon Is Nothing Then
                _timerSingleClickOnIcon = New Timer
            End If
            Return _timerSingleClickOnIcon
        End Get
        Set(value As Timer)
            _timerSingleClickOnIcon = value
        End Set
    End Property

    Public Property menu As ContextMenuStrip
        Get
            If _menu Is Nothing Then
                _menu = New ContextMenuStrip
            End If
            Return _menu
        End Get
        Set(value As ContextMenuStrip)
            value = _menu
        End Set
    End Property

    Public Property timerCheckPrinterDocuments As Timer
        Get
            If _timerCheckPrinterDocuments Is Nothing Then
                _timerCheckPrinterDocuments = New Timer
            End If
            Return _timerCheckPrinterDocuments
        End Get
        Set(value As Timer)
            _timerCheckPrinterDocuments = value
        End Set
    End Property

    Public Sub New()
        localSettings.lastProgramVersion = My.Application.Info.Version
        ' The path is stored with a trailing backslash, so file names can be appended to it
        ' directly.
        localSettings.rutaPrograma = My.Application.Info.DirectoryPath + "\"
        ''Si se puede actualizar el programa, paramos el proceso el proceso
        Dim updater = Process.Start(My.Application.Info.DirectoryPath + "\ETPrinterUpdaterUI.exe")
        ' This blocks the constructor until the updater exits, so the tray icon does not appear
        ' and polling does not start before then.
        updater.WaitForExit()
        taskbarIconInit()
        contextualMenuInit()
        initWaitingDocuments()
    End Sub

    Private Sub initWaitingDocuments()
        ''Ejecutamos cada 4 segundos el proceso de comprobación de documentos pendientes
        timerCheckPrinterDocuments.Interval = 4000
        ' Four seconds is the wait between the end of one check and the next, because the tick
        ' handler switches the timer off while it works.
        timerCheckPrinterDocuments.Enabled = True
        AddHandler timerCheckPrinterDocuments.Tick, AddressOf timerCheckPrinterDocumentsTick
        timerCheckPrinterDocuments.Start()
    End Sub

    Private Sub timerCheckPrinterDocumentsTick(sender As Object, e As EventArgs)
        Try
            ' With the timer disabled first, no tick fires while check runs. The Finally turns the
            ' timer back on even when check throws, and the exception is dropped, so a failed pass
            ' only waits for the next poll.
            timerCheckPrinterDocuments.Enabled = False
            ' A fresh printerBrain is built on each tick, so no instance state carries over from
            ' one poll to the next.
            Dim printerBrain As New printerBrain
            printerBrain.check()
        Catch ex As Exception
            ''no hacemos nada
        Finally
            timerCheckPrinterDocuments.Enabled = True
        End Try

    End Sub

    Private Sub taskbarIconInit()
        icon.Icon = My.Resources.etfirmas_systray_icon
        icon.Visible = True
    End Sub

    Private Sub contextualMenuInit()
        ' A disabled label acts as a non-clickable title that shows the running version.
        Dim lbl As New ToolStripLabel("Impresora virtual de ET Firma V." + My.Application.Info.Version.ToString + " - Gartenex")
        lbl.Enabled = False
        menu.Items.Add(lbl)

        menu.Items.Add(New ToolStripSeparator())
        ' The status label is disabled so it shows as read-only text. Other code can change its
        ' text through the status property after it is added here.
        status.Enabled = False
        menu.Items.Add(status)
        menu.Items.Add("Opciones", Nothing, AddressOf btnOpciones_click)

        menu.Items.Add("Acerca de", Nothing, AddressOf btnAcercade_click)
        menu.Items.Add("Buscar actualizaciones", Nothing, AddressOf btnUpdate_click)
        menu.Items.Add(New ToolStripSeparator())

        menu.Items.Add("Formularios", Nothing, AddressOf btnFormularios_click)
        menu.Items.Add(New ToolStripSeparator())
        menu.Items.Add("Salir", Nothing, AddressOf btnSalir_click)
        ' With the strip assigned, NotifyIcon opens it on a right click by itself. A left click
        ' goes through icon_click instead.
        icon.ContextMenuStrip = menu
        icon.Text = "Impresora virtual de ET Firma"
        AddHandler icon.MouseClick, AddressOf icon_click
        menu.Show()
        menu.Close()
    End Sub

    Private Sub btnFormularios_click(sender As Object, e As EventArgs)
        Dim sFormularios = New formularios
        sFormularios.Show()
    End Sub

    ''' <summary>
    ''' Unlike the constructor, this starts the updater with the feedback argument and does not wait
    ''' for it to exit.
    ''' </summary>
    Private Sub btnUpdate_click(sender As Object, e As EventArgs)
        ''Si se puede actualizar el programa, paramos el proceso el proceso
        Dim updater = Process.Start(My.Application.Info.DirectoryPath + "\ETPrinterUpdaterUI.exe", "/feedback")
    End Sub

    ''' <summary>
    ''' A left click starts a 200 ms timer whose tick opens the menu through NotifyIcon's non-public
    ''' ShowContextMenu, or at the pointer where NotifyIcon has none (Mono). Otherwise only a right
    ''' click opens it.
    ''' </summary>
    Private Sub icon_click(sender As Object, e As MouseEventArgs)
        If (e.Button = MouseButtons.Left) Then
            timerSingleClickOnIcon.Interval = 200
            timerSingleClickOnIcon.Enabled = True
            AddHandler timerSingleClickOnIcon.Tick, AddressOf timerSingleClickOnIconTimerTick
            timerSingleClickOnIcon.Start()
        End If
    End Sub

    ''Mostramos el menú en modo de notificación
    Sub timerSingleClickOnIconTimerTick(sender As Timer, e As EventArgs)
        ''usamos reflexion (introspección se llama así, no?)
        Dim showContextMenu = GetType(NotifyIcon).GetMethod("ShowContextMenu", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        If showContextMenu IsNot Nothing Then showContextMenu.Invoke(icon, Nothing) Else menu.Show(Control.MousePosition)
        ' Disabling the timer after its first tick makes one left click open the menu once.
        timerSingleClickOnIcon.Enabled = False
    End Sub

    Private Sub btnSalir_click(sender As Object, e As EventArgs)
        ' The icon is disposed before Environment.Exit so it leaves the notification area at once,
        ' instead of staying there until the pointer passes over it.
        icon.Dispose()
        Environment.Exit(0)
    End Sub

    Private Sub btnOpciones_click(sender As Object, e As EventArgs)
        Process.Start("ETFirma API.exe", "showloginwindow=true")
    End Sub

    Private Sub btnAcercade_click(sender As Object, e As EventArgs)
        MessageBox.Show("La impresora virtual ET Firma envía documentos a un iPad que tenga la aplicación ET Firma funcionando. Se inicia un proceso de firma digital en la tableta, y cuando ha finalizado, podrás guardar el documento firmado.", "ET Firma - Meltavel Team Soft", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub


End Class
