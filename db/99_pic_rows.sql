-- Rows the picture pages need.

-- SystemSet: where uploaded pictures are stored and the web prefix that shows them. 10210 (SysAllUploadSvr, WXMain)
-- and 10212 (SysAllUploadSvrNew) are folders the server writes to, relative to its working folder (the repository's
-- root, where run-web.sh starts it); 10209 and 10214 (PicFromType 3) are what GetPosition puts before a stored PicPath.
-- Written the Windows way, with backslashes: under Mono (MONO_IOMAP) a file's path maps them to folders, while
-- Directory.Exists/CreateDirectory (GetFolder's 10210 & "0000\", 10212 & "\") take the name as it stands, so the folder
-- they make is an empty one named so in the working folder, outside the site (one beside the real folder, "X" and
-- "X\", would overflow the site's FileSystemWatcher at start); the folder and its 0000/ are kept in the repository.
-- 10230/10231: a picture's document number and show type when the upload names none (7, MTSubListAttach's default).
INSERT INTO dbo.SystemSet (SetIndex,SetValue,SetDescription,EditFlag) VALUES
    (10209,'/SysUploadPic/',N'图片网址前缀',1),
    (10210,'001_ObneNia\web\SysUploadPic\',N'图片上传目录',1),
    (10212,'001_ObneNia\web\SysUploadPic',N'附件上传目录',1),
    (10214,'/SysUploadPic/',N'图片网址前缀(来源类型3)',1),
    (10230,'',N'图片默认单证编号',1),
    (10231,'7',N'图片默认显示类型',1)
GO
