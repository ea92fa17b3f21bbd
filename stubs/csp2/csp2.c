/*
 * Stand-in for the scanner maker's CSP2 library (csp2.dll, Windows only) and the serial barcode
 * scanner behind it. Built as libcsp2.so, which Mono loads for Lib "csp2.dll".
 *
 * The scanner on COM<n> is the file COM<n>.txt in the folder named by CSP2_STUB_DIR: its first
 * line is the scanner's id as hex byte pairs, each further line one barcode stored in the scanner.
 * Only the functions the program calls are here.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

#define MAX_LINE 256
#define MAX_BARCODES 1024

static char scanner_file[4096];           /* the open scanner's file, empty when none is open */
static char barcodes[MAX_BARCODES][MAX_LINE];
static int barcode_count;

static void trim_line(char *line)
{
    line[strcspn(line, "\r\n")] = '\0';
}

/* Reads the scanner's file: its id line into id (if given) and the stored barcodes (if given).
 * Returns the number of barcodes, or -1 when no scanner is open or its file can't be read. */
static int read_scanner(char *id, char (*codes)[MAX_LINE])
{
    char line[MAX_LINE];
    int count = 0;
    FILE *f;

    if (scanner_file[0] == '\0' || (f = fopen(scanner_file, "r")) == NULL)
        return -1;
    if (fgets(line, sizeof line, f) != NULL && id != NULL) {
        trim_line(line);
        strcpy(id, line);
    }
    while (count < MAX_BARCODES && fgets(line, sizeof line, f) != NULL) {
        trim_line(line);
        if (line[0] == '\0')
            continue;
        if (codes != NULL)
            strcpy(codes[count], line);
        count++;
    }
    fclose(f);
    return count;
}

/* port is zero based: 0 is COM1. */
int csp2Init(int port)
{
    const char *dir = getenv("CSP2_STUB_DIR");
    FILE *f;

    scanner_file[0] = '\0';
    barcode_count = 0;
    if (dir == NULL || port < 0)
        return -1;
    snprintf(scanner_file, sizeof scanner_file, "%s/COM%d.txt", dir, port + 1);
    if ((f = fopen(scanner_file, "r")) == NULL) {
        scanner_file[0] = '\0';
        return -1;
    }
    fclose(f);
    return 0;
}

int csp2Restore(void)
{
    scanner_file[0] = '\0';
    barcode_count = 0;
    return 0;
}

int csp2DataAvailable(void)
{
    int count = read_scanner(NULL, NULL);
    return count < 0 ? count : count > 0;
}

int csp2ReadData(void)
{
    int count = read_scanner(NULL, barcodes);
    barcode_count = count < 0 ? 0 : count;
    return count;
}

/* A packet is its length and code type, the barcode's characters and a 4-byte time stamp. */
int csp2GetPacket(unsigned char *buffer, int n, int max_length)
{
    time_t now = time(NULL);
    int length, i;

    if (n < 0 || n >= barcode_count)
        return -1;
    length = (int)strlen(barcodes[n]) + 6;
    if (length > max_length)
        return -2;
    buffer[0] = (unsigned char)length;
    buffer[1] = 0;
    memcpy(buffer + 2, barcodes[n], length - 6);
    for (i = 0; i < 4; i++)
        buffer[length - 4 + i] = (unsigned char)(now >> (8 * i));
    return length;
}

int csp2GetDeviceId(unsigned char *buffer, int max_length)
{
    char id[MAX_LINE] = "";
    unsigned int byte;
    int count = 0;

    if (read_scanner(id, NULL) < 0)
        return -1;
    while (sscanf(id + 2 * count, "%2x", &byte) == 1) {
        if (count >= max_length)
            return -2;
        buffer[count++] = (unsigned char)byte;
    }
    return count;
}

/* Removes the stored barcodes and keeps the id. */
int csp2ClearData(void)
{
    char id[MAX_LINE] = "";
    FILE *f;

    if (read_scanner(id, NULL) < 0 || (f = fopen(scanner_file, "w")) == NULL)
        return -1;
    fprintf(f, "%s\n", id);
    fclose(f);
    barcode_count = 0;
    return 0;
}
