' Declares an empty public class that has no fields, methods or behaviour.
Option Strict On
Public Class CE5_ProcessRelsForSlaveStations_PMS


End Class
