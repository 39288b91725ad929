# Checks that the password may be used for [UserName] on [HostName]
$Password = '[CurrentPassword]'
if ($Password.Length -lt 12 -or $Password.Contains('[UserName]')) {
    Write-Output "False"
} else {
    Write-Output "True"
}
