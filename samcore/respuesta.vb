''' <summary>
''' Marcas de las respuestas de la lógica. Una respuesta "A|id" es un éxito que lleva el id nuevo
''' como segundo campo separado por "|"; quien llama la reconoce con Contains(respuesta.A.ToString).
''' </summary>
Public Enum respuesta
    ''' <summary>Éxito (aceptado).</summary>
    A = 1
End Enum
