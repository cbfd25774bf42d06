<%@ Page Language="C#" AutoEventWireup="false" Inherits="WELNONO.UL_OTSDetail_Add" ValidateRequest="false" %>
<%@ Register TagPrefix="tt" Namespace="TTDateWeb.TTControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="tt" Namespace="TTtext.FRW" Assembly="WELNONO" %>
<!-- #include file="UL_OTSDetail_Form.inc" -->
