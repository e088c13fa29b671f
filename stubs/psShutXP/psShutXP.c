/* Stand-in for psShutXP.exe, the device's shut-down tool: it only says it was asked. */
#include <stdio.h>

int main(int argc, char **argv)
{
    printf("psShutXP: asked to shut the device down; command line:");
    for (int i = 1; i < argc; i++) printf(" %s", argv[i]);
    printf("\n");
    return 0;
}
