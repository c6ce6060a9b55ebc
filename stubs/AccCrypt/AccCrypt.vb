' Stand-in for the outside library AccCrypt_Net20 (the ACC message encryption), which cannot be had.
Namespace AccCrypt_Net20
End Namespace
