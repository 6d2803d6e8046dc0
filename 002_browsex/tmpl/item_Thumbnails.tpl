<div>
<input type="checkbox" id="CHK_{$FILEID}">
<img src="{$ICONURL}">
<a href="JavaScript:void(0)" id="FILE_{$FILEID}" title="{$FULLNAME}">{$FILENAME}</a>
<span id="TAGS_{$FILEID}">{$TAGLINK}</span> <a href="JavaScript:void(0)" id="EDIT_{$FILEID}">[編集]</a>
<input type="text" id="TAGFORM_{$FILEID}" value="{$TAGTEXT}" style="DISPLAY: none">
</div>
