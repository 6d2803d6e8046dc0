<tr>
<td><input type="checkbox" id="CHK_{$FILEID}"></td>
<td><img src="{$ICONURL}"></td>
<td><a href="JavaScript:void(0)" id="FILE_{$FILEID}" title="{$FULLNAME}">{$FILENAME}</a></td>
<td>{$LASTWRITETIME}</td>
<td>{$TYPE}</td>
<td>{$LENGTH}</td>
<td>{$MD5}</td>
<td><span id="TAGS_{$FILEID}">{$TAGLINK}</span> <a href="JavaScript:void(0)" id="EDIT_{$FILEID}">[編集]</a>
<input type="text" id="TAGFORM_{$FILEID}" value="{$TAGTEXT}" style="DISPLAY: none"></td>
</tr>
