Imports CelabsAPI
Imports System.Data.SqlClient
