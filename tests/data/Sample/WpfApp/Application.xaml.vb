Class Application

End Class
