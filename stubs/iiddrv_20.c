/* Stand-in for the pen reader's driver iiddrv_20.dll, built as libiiddrv_20.so so that Mono
   finds it for "iiddrv_20.dll". The pen is not rebuilt: it always answers, and the tag in its
   field is a file named by the environment variable IIDDRV_TAG, whose first 8 bytes are the
   tag's identifier and the rest its 2000 bytes of memory. Without that file there is no tag. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define NO_TAG 0x24
#define MEMORY 2000

static unsigned char tag[8 + MEMORY];

static int load(void)
{
    const char *name = getenv("IIDDRV_TAG");
    FILE *f = name ? fopen(name, "rb") : NULL;
    if (!f) return 0;
    memset(tag, 0, sizeof tag);
    fread(tag, 1, sizeof tag, f);
    fclose(f);
    return 1;
}

/* 0 when the tag is in the field, has this identifier and holds from..from+length-1. */
static unsigned char check(const unsigned char *identifier, int from, int length)
{
    if (!load() || memcmp(identifier, tag, 8) != 0) return NO_TAG;
    return from < 0 || length < 0 || from + length > MEMORY;
}

unsigned char c_set_port_type(unsigned char porttype, const char *portname) { return porttype; }
unsigned char c_set_system_mask(int mask) { return 0; }
unsigned char c_set_interface_type(int frequency) { return 0; }
unsigned char c_set_timeout(int timeout) { return 0; }
unsigned char c_initialize(void) { return 0; }
unsigned char c_read_reader_id(int *reader_id, unsigned char *data) { return 0; }
unsigned char c_terminate(void) { return 0; }

/* The identifier goes to pByte[1..8]. */
unsigned char c_identify(unsigned char *pbyte)
{
    if (!load()) return NO_TAG;
    memcpy(pbyte + 1, tag, 8);
    return 0;
}

/* The bytes read go to data[1..length]. */
unsigned char c_readbytes(const unsigned char *identifier, int from, int length, unsigned char *data)
{
    unsigned char err = check(identifier, from, length);
    if (!err) memcpy(data + 1, tag + 8 + from, length);
    return err;
}

unsigned char c_writebytes(const unsigned char *identifier, int from, int length,
                           const unsigned char *data, unsigned char locked)
{
    unsigned char err = check(identifier, from, length);
    if (err) return err;
    memcpy(tag + 8 + from, data, length);
    FILE *f = fopen(getenv("IIDDRV_TAG"), "wb");
    if (!f) return NO_TAG;
    fwrite(tag, 1, sizeof tag, f);
    fclose(f);
    return 0;
}
