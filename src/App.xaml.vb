''' <summary>
''' Startup opens MainWindow.xaml through StartupUri, so this class holds no handlers.
''' </summary>
Class Application

    ' アプリケーション レベルのイベント (スタートアップや終了など) を
    ' 処理するには、このファイルでイベント ハンドラーを記述します。

End Class
