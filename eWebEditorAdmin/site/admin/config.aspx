<%@ Page Language="C#" Inherits="eWebEditorAdmin.Config" %>
