<%@ Page Language="C#" AutoEventWireup="false" Inherits="FREBill.SignOff" %>
