''' <summary>
''' The formats a DateTimeBox shows and takes: dates in day, month and year order with a four- or
''' two-digit year, and times with hours and minutes, or seconds too, on a 12- or 24-hour clock.
''' </summary>
Public Enum Stencils
    DDMMYYYY = 0
    MMDDYYYY
    YYYYMMDD
    DDMMYY
    MMDDYY
    HHMM12
    HHMM24
    HHMMSS12
    HHMMSS24
End Enum
