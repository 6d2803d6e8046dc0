<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8">
<title>browsex</title>
</head>
<body>
<div>
<input type="checkbox" id="CHKALL">
<a href="JavaScript:void(0)" id="COL_FullName">名前</a>{$NAME_ARROW}
<a href="JavaScript:void(0)" id="COL_LastWriteTime">更新日時</a>{$LASTWRITETIME_ARROW}
<a href="JavaScript:void(0)" id="COL_Type">種類</a>{$TYPE_ARROW}
<a href="JavaScript:void(0)" id="COL_Length">サイズ</a>{$LENGTH_ARROW}
<a href="JavaScript:void(0)" id="COL_MD5">MD5</a>{$MD5_ARROW}
</div>
