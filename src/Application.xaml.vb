''' <summary>
''' Aplicación WPF; My.Application devuelve esta clase. Arranca con WindowPrincipal (StartupUri).
''' </summary>
Class Application

End Class
