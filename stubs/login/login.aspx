<%@ Page Inherits="StandInLogin" %>
