#!/usr/bin/perl
# Stand-in for the product's perl client (uf90c.pl), which talks to the product's document server
# and cannot be had here. Like stubs/uf90cc it takes -wcl and the arguments, reads -z / -zx files
# (deleting a -zx file), reports each argument on standard error and copies the -i file to the -o
# file line by line. Backslashes in a path are read as slashes.
use strict; $| = 1;
my @all;
while (@ARGV) {
    my $arg = shift @ARGV;
    if (($arg eq '-z' || $arg eq '-zx') && @ARGV) {
        (my $fn = shift @ARGV) =~ s{\\}{/}g;
        open my $f, '<', $fn or die "$fn: $!\n";
        my $text = do { local $/; <$f> }; close $f;
        push @all, map { s/"//gr } $text =~ /((?:"[^"]*"|\S)+)/g;
        unlink $fn if $arg eq '-zx';
    } else { push @all, $arg }
}
print STDERR "argument: $_\n" for @all;
my %arg; for my $k (0 .. $#all - 1) { $arg{$all[$k]} //= $all[$k + 1] }
my ($in, $out) = ($arg{'-i'} // '', $arg{'-o'} // '');
$out =~ s/^client://i; s{\\}{/}g for $in, $out;
exit 0 if $in eq '' || $out eq '';
open my $i, '<', $in or die "$in: $!\n"; open my $o, '>', $out or die "$out: $!\n";
my $n = 0;
while (my $line = <$i>) { print $o $line; $o->flush; print STDERR "line ", ++$n, " written\n"; select undef, undef, undef, 0.3 }
exit 0;
