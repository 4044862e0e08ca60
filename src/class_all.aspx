<%@ Page Language="vb" AutoEventWireup="false" Inherits="WebApplication1.class_all" %>
<html><head><title>全部分类</title></head><body></body></html>
