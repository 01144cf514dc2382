' Holds one element's contact data, level, day range, daily time window, weekday selection and
' permission set as properties. The start and end times are kept as DateTime values. Their hour
' and minute are edited separately, and each setter rebuilds the whole time from the other part.
' The weekday flags are mirrored into a seven-character string, one position per day from Monday
' to Sunday, which Dias exposes read-only. Permission checks go through the default indexed
' property to the CLS_PERMISOS instance, which must be assigned first.
Namespace Classes
Public Class CLS_ELEMENTO
  Protected m_NIVEL As Integer
  Protected m_DIAINI As Integer
  Protected m_DIAFIN As Integer
  Protected m_HORAINI As DateTime
  Protected m_HORAFIN As DateTime
  Protected m_EMAIL As String
  Protected m_TELEFONO As String
  Protected m_LUNES As Boolean
  Protected m_MARTES As Boolean
  Protected m_MIERCOLES As Boolean
  Protected m_JUEVES As Boolean
  Protected m_VIERNES As Boolean
  Protected m_SABADO As Boolean
  Protected m_DOMINGO As Boolean
  ''' <summary>
  ''' Position 1 is Monday and position 7 is Sunday; "*" marks a selected day and a space an
  ''' unselected one. A subclass that writes the m_ day fields directly leaves this string
  ''' unchanged, so the two can disagree.
  ''' </summary>
  Protected m_DIAS As String = New String(" "c, 7)
  Protected m_existe As Boolean
  Protected m_UseEmail As Integer
  Protected m_CreateDate As DateTime
  Protected m_PERMISOS As CLS_PERMISOS
  Protected row As DataRow

  Sub New()

  End Sub
  Property UseEmail As Integer
    Get
      Return m_UseEmail
    End Get
    Set(value As Integer)
      m_UseEmail = value
    End Set
  End Property
  Property Correo As String
    Get
      Return m_EMAIL
    End Get
    Set(value As String)
      m_EMAIL = value
    End Set
  End Property
  Property Nivel As Integer
    Get
      Return m_NIVEL
    End Get
    Set(value As Integer)
      m_NIVEL = value
    End Set
  End Property
  Property DiaInicio As Integer
    Get
      Return m_DIAINI
    End Get
    Set(value As Integer)
      m_DIAINI = value
    End Set
  End Property
  Property DiaFin As Integer
    Get
      Return m_DIAFIN
    End Get
    Set(value As Integer)
      m_DIAFIN = value
    End Set
  End Property
  Property HoraInicial As Integer
    Get
      Return m_HORAINI.Hour
    End Get
    Set(value As Integer)
      ' The new hour is joined with the current minute as text and parsed back; hour 9 with minute
      ' 30 gives "09:30:00". A time-only string parses onto the current date, and an hour outside
      ' 0–23 makes the parse throw. Before any set, the minute reads 0 from the default DateTime.
      Dim Str As String = Format(value, "0#") & ":" & Format(MinutoInicial, "0#") & ":00"
      m_HORAINI = Convert.ToDateTime(Str)
    End Set
  End Property
  Property MinutoInicial As Integer
    Get
      Return m_HORAINI.Minute
    End Get
    Set(value As Integer)
      ' Mirrors the hour setter: hour 14 with new minute 5 gives "14:05:00". A minute above 59
      ' makes the parse throw.
      Dim Str As String = Format(HoraInicial, "0#") & ":" & Format(value, "0#") & ":00"
      m_HORAINI = Convert.ToDateTime(Str)
    End Set
  End Property
  Property HoraFinal As Integer
    Get
      Return m_HORAFIN.Hour
    End Get
    Set(value As Integer)
      ' Uses the same scheme as the start time, applied to m_HORAFIN.
      Dim Str As String = Format(value, "0#") & ":" & Format(MinutoFinal, "0#") & ":00"
      m_HORAFIN = Convert.ToDateTime(Str)
    End Set
  End Property
  Property MinutoFinal As Integer
    Get
      Return m_HORAFIN.Minute
    End Get
    Set(value As Integer)
      Dim Str As String = Format(HoraFinal, "0#") & ":" & Format(value, "0#") & ":00"
      m_HORAFIN = Convert.ToDateTime(Str)
    End Set
  End Property
  Property Lunes As Boolean
    Get
      Return m_LUNES
    End Get
    Set(value As Boolean)
      ' Each day setter rewrites only its own position. The marker lands in the right place only
      ' when m_DIAS already holds the characters before it. m_DIAS starts as seven spaces, so
      ' every day has its position from the start.
      m_DIAS = IIf(value, "*", " ") + Mid(m_DIAS, 2)
      m_LUNES = value
    End Set
  End Property
  Property Martes As Boolean
    Get
      Return m_MARTES
    End Get
    Set(value As Boolean)
      ' Keeps position 1, writes position 2 and keeps positions 3 onward. Setting Martes and then
      ' Viernes on the blank string gives " *  *  ".
      m_DIAS = Mid(m_DIAS, 1, 1) + IIf(value, "*", " ") + Mid(m_DIAS, 3)
      m_MARTES = value
    End Set
  End Property
  Property Miercoles As Boolean
    Get
      Return m_MIERCOLES
    End Get
    Set(value As Boolean)
      m_DIAS = Mid(m_DIAS, 1, 2) + IIf(value, "*", " ") + Mid(m_DIAS, 4)
      m_MIERCOLES = value
    End Set
  End Property
  Property Jueves As Boolean
    Get
      Return m_JUEVES
    End Get
    Set(value As Boolean)
      m_DIAS = Mid(m_DIAS, 1, 3) + IIf(value, "*", " ") + Mid(m_DIAS, 5)
      m_JUEVES = value
    End Set
  End Property
  Property Viernes As Boolean
    Get
      Return m_VIERNES
    End Get
    Set(value As Boolean)
      m_DIAS = Mid(m_DIAS, 1, 4) + IIf(value, "*", " ") + Mid(m_DIAS, 6)
      m_VIERNES = value
    End Set
  End Property
  Property Sabado As Boolean
    Get
      Return m_SABADO
    End Get
    Set(value As Boolean)
      m_DIAS = Mid(m_DIAS, 1, 5) + IIf(value, "*", " ") + Mid(m_DIAS, 7)
      m_SABADO = value
    End Set
  End Property
  Property Domingo As Boolean
    Get
      Return m_DOMINGO
    End Get
    Set(value As Boolean)
      ' This is the last position, so nothing is appended after the marker and the string stays
      ' seven characters long.
      m_DIAS = Mid(m_DIAS, 1, 6) + IIf(value, "*", " ")
      m_DOMINGO = value
    End Set
  End Property
  Property Existe As Boolean
    Get
      Return m_existe
    End Get
    Set(value As Boolean)
      m_existe = value
    End Set
  End Property
  Property Permisos As CLS_PERMISOS
    Get
      Return m_PERMISOS
    End Get
    Set(value As CLS_PERMISOS)
      m_PERMISOS = value
    End Set
  End Property
  Property CreateDate As DateTime
    Get
      Return m_CreateDate
    End Get
    Set(value As DateTime)
      m_CreateDate = value
    End Set
  End Property
  Default Public Property Permiso(Index As Integer) As Boolean
    Get
      ' Forwards the index to the default member of CLS_PERMISOS. Permisos must be set first, or
      ' m_PERMISOS is Nothing and the call fails.
      Return m_PERMISOS(Index)
    End Get
    Set(Value As Boolean)
      m_PERMISOS(Index) = Value
    End Set
  End Property
  ReadOnly Property Dias As String
    Get
      Return m_DIAS
    End Get
  End Property
  ''' <summary>
  ''' Declared without a type, so it is Object; the setter converts the value on storing it in the
  ''' String field.
  ''' </summary>
  Property Telefono
    Get
      Return m_TELEFONO
    End Get
    Set(value)
      m_TELEFONO = value
    End Set
  End Property

End Class
End Namespace
