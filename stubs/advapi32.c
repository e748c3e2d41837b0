/*
 * Stand-in for the Windows advapi32.dll, built as libadvapi32.so for Mono on Linux.
 * Only the member that OBTARIX.IPC calls. Security descriptors mean nothing here: the
 * conversion gives an empty descriptor in a buffer that kernel32's LocalFree frees.
 */
#include <stdlib.h>

#define SECURITY_DESCRIPTOR_SIZE 20

int ConvertStringSecurityDescriptorToSecurityDescriptor(const char *descriptor, unsigned revision,
                                                        void **securityDescriptor, unsigned long *size)
{
    if (!descriptor || !securityDescriptor) return 0;
    *securityDescriptor = calloc(1, SECURITY_DESCRIPTOR_SIZE);
    if (size) *size = SECURITY_DESCRIPTOR_SIZE;
    return *securityDescriptor != NULL;
}
