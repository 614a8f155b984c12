<%@ Page Language="C#" Inherits="eWebEditorAdmin.Login" %>
