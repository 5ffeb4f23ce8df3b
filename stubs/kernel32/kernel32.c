/*
 * Stand-in for the one call of Windows' kernel32.dll that modHelpers declares:
 * GetVolumeInformationA, with the API's own types (DWORD and BOOL are 32 bits).
 * The serial number is a 32-bit number taken from the identifier of the file system that holds
 * the root (statvfs's f_fsid); a drive root such as "C:\" means "/".
 * Built by ImageMentorLicensing.vbproj as libkernel32.so beside the assembly, where Mono finds it.
 */
#include <stdint.h>
#include <string.h>
#include <sys/statvfs.h>

int32_t GetVolumeInformationA(const char *lpRootPathName, char *lpVolumeNameBuffer,
                              uint32_t nVolumeNameSize, uint32_t *lpVolumeSerialNumber,
                              uint32_t *lpMaximumComponentLength, uint32_t *lpFileSystemFlags,
                              char *lpFileSystemNameBuffer, uint32_t nFileSystemNameSize)
{
    struct statvfs sv;
    const char *path = lpRootPathName;

    if (path == NULL || (strlen(path) == 3 && path[1] == ':' && path[2] == '\\'))
        path = "/";
    if (statvfs(path, &sv) != 0)
        return 0;
    if (lpVolumeSerialNumber != NULL)
        *lpVolumeSerialNumber = (uint32_t)sv.f_fsid;
    if (lpMaximumComponentLength != NULL)
        *lpMaximumComponentLength = (uint32_t)sv.f_namemax;
    return 1;
}
