<%@ Page AutoEventWireup="false" Inherits="stubs.ingreso" %>
