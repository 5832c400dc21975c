Namespace My

   Partial Friend Class MyApplication

      ''' <summary>
      ''' Starts the error handling before the main form loads: the debug log goes to the user's
      ''' local application data folder, and unhandled exceptions are logged there.
      ''' </summary>
      Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
         Global.Melvevan.Libraries.VelviTia.ErrorHandling.GenericDebug.InitializeErrorHandling()
      End Sub

   End Class

End Namespace
