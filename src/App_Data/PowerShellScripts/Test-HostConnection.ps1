# Tests whether a host answers on the network before an account on it is reset.
param([string]$HostName)
if (Test-Connection -ComputerName $HostName -Count 1 -Quiet) { Write-Output "Success" } else { Write-Output "Failed: $HostName did not answer." }
