#!/usr/bin/env bash
# "up": makes the network namespace evnovia-centrale, where the stand-in panel can bind UDP port 78,
# joined to this machine by a veth pair, and prints the panel's address; "down": removes both.
# Needs root and iproute2.
set -e
NS=evnovia-centrale
ip link del evnovia0 2>/dev/null || true
ip netns del $NS 2>/dev/null || true
[ "$1" = up ] || exit 0
ip netns add $NS
ip link add evnovia0 type veth peer name evnovia1 netns $NS
ip addr add 169.254.78.1/30 dev evnovia0
ip link set evnovia0 up
ip -n $NS addr add 169.254.78.2/30 dev evnovia1
ip -n $NS link set evnovia1 up
echo 169.254.78.2
