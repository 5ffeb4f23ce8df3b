/*
 * Stand-in for the one call of Windows' kernel32.dll that modHelpers declares:
 * GetVolumeInformationA, with the arguments that its Declare passes (VB's Long is 64 bits).
 * The serial number is a 32-bit number taken from the identifier of the file system that holds
 * the root (statvfs's f_fsid); a drive root such as "C:\" means "/".
 * Built by ImageMentorLicensing.vbproj as libkernel32.so beside the assembly, where Mono finds it.
 */
#include <stdint.h>
#include <string.h>
#include <sys/statvfs.h>

int64_t GetVolumeInformationA(const char *lpRootPathName, char *lpVolumeNameBuffer,
                              int32_t nVolumeNameSize, int64_t *lpVolumeSerialNumber,
                              int64_t *lpMaximumComponentLength, int64_t *lpFileSystemFlags,
                              char *lpFileSystemNameBuffer, int64_t nFileSystemNameSize)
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
        *lpMaximumComponentLength = (int64_t)sv.f_namemax;
    return 1;
}
